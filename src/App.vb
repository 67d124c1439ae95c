Imports System.Configuration

''' <summary>
''' The station's settings, kept in the appSettings of the program's config file (App.config)
''' </summary>
Public NotInheritable Class App

    ''' <summary>
    ''' Created on the first read of Configuration and reused afterwards, so every caller shares one
    ''' Configuration instance and one opened config file.
    ''' </summary>
    Private Shared _configuration As Configuration

    Public Shared ReadOnly Property Configuration As Configuration
        Get
            If _configuration Is Nothing Then
                _configuration = New Configuration()
            End If
            Return _configuration
        End Get
    End Property

End Class

Public Class Configuration

    ''' <summary>
    ''' The EC number shown in place of a blank tag's when tag IDs are formatted
    ''' </summary>
    Public Const TEST_EC As String = "99"

    ''' <summary>
    ''' Opened once per instance, and all reads and writes go through it, so a value set through
    ''' Item is seen by later reads of this instance before Write saves it.
    ''' </summary>
    Private ReadOnly _config As System.Configuration.Configuration = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)

    ''' <summary>
    ''' A setting's text as it stands in the file
    ''' </summary>
    Default Public Property Item(key As String) As String
        Get
            ' A missing key yields Nothing. The typed properties below pass that on to their
            ' conversions, so TimeSpan.Parse or Split would throw on a missing key.
            Dim setting = _config.AppSettings.Settings(key)
            Return If(setting Is Nothing, Nothing, setting.Value)
        End Get
        Set(value As String)
            ' Remove first so the key ends up holding only the new value; Add on a key that is
            ' still present would join the new value to the old one.
            _config.AppSettings.Settings.Remove(key)
            _config.AppSettings.Settings.Add(key, value)
        End Set
    End Property

    ''' <summary>
    ''' Saves the settings to the program's config file
    ''' </summary>
    Public Sub Write()
        ' Set values exist only in memory until this runs. Modified mode saves the changed
        ' settings, and RefreshSection makes ConfigurationManager.AppSettings reread the saved
        ' file.
        _config.Save(ConfigurationSaveMode.Modified)
        ConfigurationManager.RefreshSection("appSettings")
    End Sub

    Public ReadOnly Property AdminPassword As String
        Get
            Return Item("AdminPassword")
        End Get
    End Property

    Public ReadOnly Property ServicePassword As String
        Get
            Return Item("ServicePassword")
        End Get
    End Property

    Public ReadOnly Property Username As String
        Get
            Return Item("Username")
        End Get
    End Property

    Public ReadOnly Property VerboseMode As Boolean
        Get
            Return CBool(Item("VerboseMode"))
        End Get
    End Property

    Public ReadOnly Property UseLogging As Boolean
        Get
            Return CBool(Item("UseLogging"))
        End Get
    End Property

    Public ReadOnly Property StationName As String
        Get
            Return Item("StationName")
        End Get
    End Property

    Public ReadOnly Property StationID As String
        Get
            Return Item("StationID")
        End Get
    End Property

    Public ReadOnly Property ReaderID As String
        Get
            Return Item("ReaderID")
        End Get
    End Property

    Public ReadOnly Property SiteID As String
        Get
            Return Item("SiteID")
        End Get
    End Property

    Public ReadOnly Property ServiceAddress As String
        Get
            Return Item("ServiceAddress")
        End Get
    End Property

    Public ReadOnly Property ServiceTimeout As Integer
        Get
            Return CInt(Item("ServiceTimeout"))
        End Get
    End Property

    Public ReadOnly Property ReaderPort As String
        Get
            Return Item("ReaderPort")
        End Get
    End Property

    Public ReadOnly Property ReaderRegion As String
        Get
            Return Item("ReaderRegion")
        End Get
    End Property

    Public ReadOnly Property Antennas As Integer
        Get
            Return CInt(Item("Antennas"))
        End Get
    End Property

    Public ReadOnly Property ReadPower As Integer
        Get
            Return CInt(Item("ReadPower"))
        End Get
    End Property

    Public ReadOnly Property ShiftStartTime As TimeSpan
        Get
            ' The text must parse as a time span, for example "06:30:00" gives 6 hours 30 minutes.
            ' Bad or missing text throws.
            Return TimeSpan.Parse(Item("ShiftStartTime"))
        End Get
    End Property

    Public ReadOnly Property ShiftEndTime As TimeSpan
        Get
            Return TimeSpan.Parse(Item("ShiftEndTime"))
        End Get
    End Property

    Public ReadOnly Property ShiftClosure As TimeSpan
        Get
            Return TimeSpan.Parse(Item("ShiftClosure"))
        End Get
    End Property

    ''' <summary>
    ''' CByte accepts whole numbers from 0 to 255; anything outside that range throws an
    ''' OverflowException.
    ''' </summary>
    Public ReadOnly Property ReadTagsUseLocalKey As Byte
        Get
            Return CByte(Item("ReadTagsUseLocalKey"))
        End Get
    End Property

    Public ReadOnly Property ReadTagsAllow As Byte
        Get
            Return CByte(Item("ReadTagsAllow"))
        End Get
    End Property

    Public ReadOnly Property ReadTagsAction As Byte
        Get
            Return CByte(Item("ReadTagsAction"))
        End Get
    End Property

    Public ReadOnly Property ReadTagsEnabled As Byte
        Get
            Return CByte(Item("ReadTagsEnabled"))
        End Get
    End Property

    Public Property FormPosition As Point
        Get
            ' Expects the "X,Y" text written by the setter, so "120,80" gives Point(120, 80).
            Dim xy = Item("FormPosition").Split(","c)
            Return New Point(CInt(xy(0)), CInt(xy(1)))
        End Get
        Set(value As Point)
            Item("FormPosition") = value.X & "," & value.Y
        End Set
    End Property

    Public Property WindowState As FormWindowState
        Get
            ' Parses the enum name stored by the setter, so "Maximized" maps back to
            ' FormWindowState.Maximized.
            Return CType([Enum].Parse(GetType(FormWindowState), Item("WindowState")), FormWindowState)
        End Get
        Set(value As FormWindowState)
            Item("WindowState") = value.ToString()
        End Set
    End Property

End Class
