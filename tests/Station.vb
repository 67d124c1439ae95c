Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The real station window, run on a reader field file and a core service folder of its own,
''' with the modal dialogs it opens answered in turn.
''' </summary>
Friend NotInheritable Class Station
    Implements IDisposable

    ''' <summary>AWC96 A1123456789, item 615300101, process code 1, in the records.</summary>
    Public Const Tag96 As String = "A60104A0475BCD1524ACBC05"
    ''' <summary>Tag96 recoded to item 615300202, process code 2.</summary>
    Public Const Tag96Recoded As String = "A60204A0475BCD1524ACBC6A"
    ''' <summary>AWC128 B2000000042, item 615300202, in the records.</summary>
    Public Const Tag128 As String = "A80204B08000002A0000000024ACBC6A"
    ''' <summary>AWC96 C3000000007, not in the records.</summary>
    Public Const Unknown96 As String = "A60100C0C000000724ACBCCF"
    Public Const NotAwc As String = "300833B2DDD9014000000001"

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Public ReadOnly Field As String = Path.Combine(Folder, "field.txt")
    Public ReadOnly Service As String = Path.Combine(Folder, "cws")
    Public ReadOnly Form As frmMain
    Public ReadOnly Captions As New List(Of String)
    Private ReadOnly _answers As New Queue(Of Action(Of Form))
    Private ReadOnly _answered As New HashSet(Of Form)
    Private ReadOnly _timer As New Windows.Forms.Timer With {.Interval = 50}

    Public Sub New(epcs As String(), ParamArray settings() As String)
        Directory.CreateDirectory(Service)
        File.WriteAllLines(Path.Combine(Service, "records.txt"), {"A1123456789,615300101,Belt 1,1", "B2000000042,615300202,Belt 2,2"})
        File.WriteAllLines(Field, epcs)
        Dim values = {"ReaderPort", Field, "ServiceAddress", Service, "ReadPower", "3000", "ShiftStartTime", "06:00:00",
                      "ShiftEndTime", "14:00:00", "ShiftClosure", "22:00:00"}.Concat(settings).ToArray()
        For i = 0 To values.Length - 1 Step 2
            App.Configuration(values(i)) = values(i + 1)
        Next
        App.Configuration.Write()
        AddHandler _timer.Tick, AddressOf OnTick
        _timer.Start()
        Form = New frmMain()
        Form.Show()
        Assert.True(WaitFor(Function() Form.tsslCoreStatus.BackColor = Color.Green AndAlso Form.tsslRG900Status.BackColor = Color.LightGreen))
    End Sub

    ''' <summary>The run mode that the title shows.</summary>
    Public ReadOnly Property Mode As String
        Get
            Return Form.Text.Split("-"c).Last().Trim()
        End Get
    End Property

    Public ReadOnly Property Observations As String
        Get
            Dim file = Path.Combine(Service, "observations.txt")
            Return If(IO.File.Exists(file), IO.File.ReadAllText(file), "")
        End Get
    End Property

    Public Function WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 10) As Boolean
        Dim until = Date.Now.AddSeconds(seconds)
        Do
            Application.DoEvents()
            If condition() Then Return True
            Thread.Sleep(10)
        Loop While Date.Now < until
        Return False
    End Function

    ''' <summary>Clicks as soon as the station is idle, where mode buttons work.</summary>
    Public Sub ClickWhenIdle(button As Button)
        Assert.True(WaitFor(Function() Mode = "Idle"))
        button.PerformClick()
    End Sub

    ''' <summary>Activates the window while it reads tags, which starts a recode scan.</summary>
    Public Sub Scan()
        Dim onActivated = GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance)
        Assert.True(WaitFor(Function()
                                If Mode = "ReadTags" Then onActivated.Invoke(Form, {EventArgs.Empty})
                                Return Mode = "RecodeScanTags"
                            End Function))
        Assert.True(WaitFor(Function() Form.lblStatus.Text <> ""))
    End Sub

    ''' <summary>Scans the tag, takes Recode item and types the new item number.</summary>
    Public Sub EnterNewNumber(itemNumber As String)
        Scan()
        Form.btnRecodeScanTagRecodeItem.PerformClick()
        Form.tbcRecodeSteps.SelectedIndex = 1
        Form.txtRecodeNewManufacturingNumber.Text = itemNumber
    End Sub

    ''' <summary>Answers the next modal dialog; one that comes unasked for is closed.</summary>
    Public Sub Answer(reply As Action(Of Form))
        _answers.Enqueue(reply)
    End Sub

    Public Shared Function Click(text As String) As Action(Of Form)
        Return Sub(f) f.Controls.OfType(Of Button)().First(Function(b) b.Text = text).PerformClick()
    End Function

    Public Shared Function Password(text As String) As Action(Of Form)
        Return Sub(f)
                   f.Controls("txtPassword").Text = text
                   Click("OK")(f)
               End Sub
    End Function

    Private Sub OnTick(sender As Object, e As EventArgs)
        Dim dialog = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal AndAlso Not _answered.Contains(f))
        If dialog Is Nothing Then Return
        _answered.Add(dialog)
        Captions.Add(dialog.Text)
        If _answers.Count = 0 Then dialog.Close() Else _answers.Dequeue()(dialog)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Form.IsDisposed Then
            Answer(Click("Yes"))
            Form.Close()
            Form.Dispose()
        End If
        _timer.Dispose()
        Directory.Delete(Folder, True)
    End Sub

End Class
