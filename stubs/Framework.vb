' Stand-in for the NorthernApex application framework that the station imports: its texts,
' logging, hidden-string readers, threads and Windows Forms helpers. Each piece does just the
' work that the station calls.
Imports System.Configuration
Imports System.Threading

Namespace NorthernApex.CodeFramework

    ''' <summary>The program's texts and settings, read from the appSettings of its own config file.</summary>
    Public NotInheritable Class Application
        Private Shared _settings As KeyValueConfigurationCollection

        Public Shared Function Data(key As String) As String
            If _settings Is Nothing Then Initialize()
            Dim setting = _settings(key)
            Return If(setting Is Nothing, Nothing, setting.Value)
        End Function

        ''' <summary>Reads the config file again.</summary>
        Public Shared Sub Initialize()
            _settings = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).AppSettings.Settings
        End Sub
    End Class

End Namespace

Namespace NorthernApex

    Public Module ExceptionExtensions
        <System.Runtime.CompilerServices.Extension()>
        Public Function ToElmahErrorInfo(ex As Exception) As String
            Return ex.ToString()
        End Function
    End Module

End Namespace

Namespace NorthernApex.Utility

    Public Module ArrayEx
        Public Function GetSubset(Of T)(values() As T, start As Integer, count As Integer) As T()
            Dim subset(count - 1) As T
            Array.Copy(values, start, subset, 0, count)
            Return subset
        End Function
    End Module

    ''' <summary>Hidden strings: this stand-in returns the number it is given.</summary>
    Public NotInheritable Class ResourceStringReader
        Public Shared Function GetString(id As Integer) As String
            Return id.ToString()
        End Function
    End Class

    ''' <summary>Hidden values: this stand-in returns the number it is given.</summary>
    Public NotInheritable Class ResourceValueReader
        Public Shared Function GetInt32(id As Integer) As Integer
            Return id
        End Function

        Public Shared Function GetDouble(id As Integer) As Double
            Return id
        End Function
    End Class

End Namespace

Namespace NorthernApex.RFID.ThingMagic.Utilities

    ''' <summary>Hidden strings: this stand-in returns the number it is given.</summary>
    Public NotInheritable Class Message
        Public Shared Function GetString(id As Integer) As String
            Return id.ToString()
        End Function
    End Class

End Namespace

Namespace NorthernApex.Logger

    Public Enum LogLevel
        None = 0
        Fatal = 1
        ErrorException = 2
        Warning = 3
        Info = 4
        Normal = 5
        Fine = 6
        Debug = 7
    End Enum

    ''' <summary>Writes lines at or above the set level to RecodeStation.log beside the program.</summary>
    Public Class LoggerBase
        Private Shared ReadOnly _lock As New Object()
        Private Shared _level As LogLevel = LogLevel.Fatal
        Private Shared _writer As StreamWriter

        Public Shared ReadOnly Property FileName As String
            Get
                Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RecodeStation.log")
            End Get
        End Property

        Public Shared Sub SetLevel(level As LogLevel)
            _level = level
        End Sub

        Public Shared Function GetLevel(level As LogLevel) As LogLevel
            Return level
        End Function

        Public Shared Sub Log(level As LogLevel, format As String, ParamArray args() As Object)
            If level = LogLevel.None OrElse level > _level Then Return
            SyncLock _lock
                If _writer Is Nothing Then
                    _writer = New StreamWriter(FileName, True) With {.AutoFlush = True}
                End If
                Dim text = If(args.Length = 0, format, String.Format(format, args))
                _writer.WriteLine("{0:s} {1} {2}", Date.Now, level, text)
            End SyncLock
        End Sub

        Public Shared Sub Shutdown()
            SyncLock _lock
                If _writer IsNot Nothing Then _writer.Dispose()
                _writer = Nothing
            End SyncLock
        End Sub
    End Class

    Public Module Logging
        ''' <summary>The logger, for calls such as log.SetLevel that reach its shared members.</summary>
        Public Function Log() As LoggerBase
            Return New LoggerBase()
        End Function

        Public Sub Log(level As LogLevel, format As String, ParamArray args() As Object)
            LoggerBase.Log(level, format, args)
        End Sub

        Public Sub Shutdown()
            LoggerBase.Shutdown()
        End Sub

        ''' <summary>The level the logger applies for the one asked for.</summary>
        Public Function ApplyLevel(level As LogLevel) As LogLevel
            Return LoggerBase.GetLevel(level)
        End Function
    End Module

End Namespace

Namespace NorthernApex.Threading

    ''' <summary>A control that runs Cycle on a background thread until it is killed.</summary>
    Public MustInherit Class ThreadManager
        Private _thread As Thread
        Private _stop As Boolean
        Private Const Interval As Integer = 200

        Public Overridable Sub Start()
            _stop = False
            _thread = New Thread(AddressOf Run) With {.IsBackground = True}
            _thread.Start()
        End Sub

        Private Sub Run()
            Do Until Volatile.Read(_stop)
                Cycle()
                Thread.Sleep(Interval)
            Loop
        End Sub

        Protected MustOverride Sub Cycle()

        ''' <summary>Stops the threads and waits for each up to the timeout in milliseconds.</summary>
        Public Shared Function KillThreads(timeout As Integer, controls() As ThreadManager) As Boolean
            Dim stopped = True
            For Each control In controls.Where(Function(c) c IsNot Nothing)
                Volatile.Write(control._stop, True)
            Next
            For Each control In controls.Where(Function(c) c IsNot Nothing AndAlso c._thread IsNot Nothing)
                stopped = control._thread.Join(timeout) AndAlso stopped
            Next
            Return stopped
        End Function
    End Class

End Namespace

Namespace NorthernApex.Windows.Forms

    Public Class FormValidator
        Public Delegate Function ValidationHandler(ctrl As Control) As Boolean

        Public Event ControlValidated(ctrl As Control, isValid As Boolean)

        Private ReadOnly _rules As New Dictionary(Of Control, Tuple(Of ErrorProvider, ValidationHandler))

        ''' <summary>
        ''' Validates the control when it is left, and as it is typed in when onChange is set. The
        ''' error provider, where given, shows the result.
        ''' </summary>
        Public Sub Validate(ctrl As Control, errors As ErrorProvider, handler As ValidationHandler, onChange As Boolean)
            _rules(ctrl) = Tuple.Create(errors, handler)
            AddHandler ctrl.Validated, AddressOf OnControlEvent
            If onChange Then AddHandler ctrl.TextChanged, AddressOf OnControlEvent
        End Sub

        ''' <summary>Validates every registered control among these and their children.</summary>
        Public Function Validate(controls As Control.ControlCollection) As Boolean
            Dim valid = True
            For Each ctrl As Control In controls
                If _rules.ContainsKey(ctrl) Then valid = Check(ctrl) And valid
                valid = Validate(ctrl.Controls) And valid
            Next
            Return valid
        End Function

        Private Sub OnControlEvent(sender As Object, e As EventArgs)
            Check(DirectCast(sender, Control))
        End Sub

        Private Function Check(ctrl As Control) As Boolean
            Dim rule = _rules(ctrl)
            Dim valid = rule.Item2(ctrl)
            If rule.Item1 IsNot Nothing Then rule.Item1.SetError(ctrl, If(valid, "", "Invalid"))
            RaiseEvent ControlValidated(ctrl, valid)
            Return valid
        End Function
    End Class

    Public NotInheritable Class FormHelper
        ''' <summary>Closes the other forms still open, so that none outlives this one.</summary>
        Public Shared Sub Close(form As Form)
            For Each other In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot form).ToList()
                other.Close()
            Next
        End Sub
    End Class

    Public NotInheritable Class UIHelper
        ''' <summary>Whether the value is listed in the comma-separated appSettings entry.</summary>
        Public Shared Function IsUiEnabled(value As String, setting As String) As Boolean
            Dim listed = If(NorthernApex.CodeFramework.Application.Data(setting), "")
            Return listed.Split(","c).Any(Function(v) v.Trim() = value)
        End Function
    End Class

    ''' <summary>Writes to a control from any thread; a missing control is passed over.</summary>
    Public Module WriteSafeControlExtensions
        Private Sub OnUiThread(ctrl As Control, action As Action)
            If ctrl Is Nothing Then Return
            If ctrl.InvokeRequired Then ctrl.BeginInvoke(action) Else action()
        End Sub

        <System.Runtime.CompilerServices.Extension()>
        Public Sub WriteSafeControlText(ctrl As Control, text As String)
            OnUiThread(ctrl, Sub() ctrl.Text = text)
        End Sub

        <System.Runtime.CompilerServices.Extension()>
        Public Sub WriteSafeControlForeColor(ctrl As Control, color As System.Drawing.Color)
            OnUiThread(ctrl, Sub() ctrl.ForeColor = color)
        End Sub

        ''' <summary>Checks a check box or radio button; other controls have no checked state.</summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub WriteSafeControlChecked(ctrl As Control, value As Boolean)
            OnUiThread(ctrl, Sub()
                                 If TypeOf ctrl Is CheckBox Then DirectCast(ctrl, CheckBox).Checked = value
                                 If TypeOf ctrl Is RadioButton Then DirectCast(ctrl, RadioButton).Checked = value
                             End Sub)
        End Sub
    End Module

End Namespace
