' Main form for an RFID read workflow, holding input validators, reader and client controls,
' run-mode flags, read counters and the current record and tag. The constructor builds the
' designer controls, and Dispose releases the designer's component container.
Imports System.ComponentModel
Imports NorthernApex
Imports NorthernApex.Collections.Generic
Imports NorthernApex.CabineTRACK.CWS.Comm
Imports NorthernApex.CabineTRACK.FID
Imports NorthernApex.IO.Utility
Imports NorthernApex.RFID.EPCglobal.Parsing
Imports NorthernApex.RFID.ThingMagic
Imports NorthernApex.RFID.ThingMagic.C1G2
Imports NorthernApex.Windows.Forms
Imports Westwind.Utilities

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Accepts exactly 11 characters: an uppercase letter, an uppercase letter or digit, then nine
    ''' digits, e.g. "AB123456789".
    ''' </summary>
    Private Const TagIdPattern As String = "^[A-Z][A-Z0-9][0-9]{9}$"
    ''' <summary>
    ''' The unescaped dot matches any single character, so both "12345.678" and "123456-001" pass.
    ''' </summary>
    Private Const ItemNumberPattern As String = "^[0-9]{5,6}.[0-9]{3}$"

    Private _formValidator As FormValidator
    Private _validator As FormValidator
    Private _validatorRecodeNumber As FormValidator
    Private _validatorQuantity As FormValidator
    Private _readerControl As M5eControl
    Private _coreClient As CoreClientControl
    Private _runMode As RunModes
    Private _isRunning As Boolean
    Private _actionButton As Button
    Private _pendingMessage As String
    Private _expectedReadCount As Integer
    Private _formatTagIds As Boolean
    Private _readCount As Integer
    Private _distinctTagCount As Integer
    Private _currentRecord As CWSRFIDRecord
    Private _currentTag As RFIDTag
    Private _shiftManager As ShiftManager
    Private _tagManager As TagManager

    ' Methods
    Public Sub New()
        ' The current record starts empty before the designer creates controls.
        Me._currentRecord = Nothing
        Me.InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The container is released only during explicit disposal, and the Finally block still
            ' runs base cleanup if this throws.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
