' Runs the program through its entry point on a thread of its own, as `mono SamplePgVbNet.exe`
' does, and works its window as a user would: clicks, and reads and closes its message boxes.
Public Class RunningProgram
    Implements IDisposable

    Public ReadOnly Form As frmMain
    Private ReadOnly Main As Thread

    Public Sub New()
        Main = New Thread(Sub() GetType(frmMain).Assembly.EntryPoint.Invoke(Nothing, New Object() {New String() {}}))
        Main.SetApartmentState(ApartmentState.STA)
        Main.Start()
        Form = WaitFor(Function() OpenForms().OfType(Of frmMain)().FirstOrDefault(Function(f) f.Visible), 20)
        Assert.NotNull(Form)
    End Sub

    Public Function Control(ByVal name As String) As Control
        Return Form.Controls.Find(name, True)(0)
    End Function

    Public Function OnUi(Of T)(ByVal read As Func(Of T)) As T
        Return CType(Form.Invoke(read), T)
    End Function

    Public Function Enabled(ByVal name As String) As Boolean
        Return OnUi(Function() Control(name).Enabled)
    End Function

    Public Sub TypeText(ByVal name As String, ByVal text As String)
        Form.Invoke(New Action(Sub() Control(name).Text = text))
    End Sub

    ' Returns once the click is handled, or once it shows a message box.
    Public Sub Click(ByVal name As String)
        Form.BeginInvoke(New Action(Sub() CType(Control(name), Button).PerformClick()))
        OnUi(Function() True)
    End Sub

    ' Waits for the next message box, closes it and returns its text; Nothing when none comes.
    Public Function NextBox(Optional ByVal seconds As Double = 5) As String
        Dim box As Form = WaitFor(Function() OpenForms().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible), seconds)
        If box Is Nothing Then Return Nothing
        Dim text As String = CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
        box.Invoke(New Action(AddressOf box.Close))
        WaitFor(Function() If(OpenForms().Contains(box), Nothing, box), 5)
        Return text
    End Function

    ' Clicks Exit and waits for the program to end.
    Public Function ExitProgram() As Boolean
        Click("btnExit")
        Return Main.Join(10000)
    End Function

    Public Shared Function WaitFor(Of T As Class)(ByVal find As Func(Of T), ByVal seconds As Double) As T
        Dim deadline As Date = Date.Now.AddSeconds(seconds)
        Do
            Dim found As T = find()
            If found IsNot Nothing OrElse Date.Now > deadline Then Return found
            Thread.Sleep(50)
        Loop
    End Function

    Private Shared Function OpenForms() As Form()
        Try
            Return Application.OpenForms.Cast(Of Form)().ToArray()
        Catch ex As InvalidOperationException
            Return New Form() {}
        End Try
    End Function

    ' After a failed test: closes what is left open, so that the next test starts anew.
    Public Sub Dispose() Implements IDisposable.Dispose
        Do While NextBox(0) IsNot Nothing
        Loop
        If Main.IsAlive Then
            Form.Invoke(New Action(AddressOf Form.Close))
            Main.Join(10000)
        End If
    End Sub
End Class
