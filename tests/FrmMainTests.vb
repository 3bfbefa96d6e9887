' The jobs of frmMain, clicked through as a user would, on the stand-in printer AP3.
Public Class FrmMainTests
    Private Shared ReadOnly StatusFile As String = Path.Combine(Path.GetTempPath(), "AP3.status")
    Private Shared ReadOnly PdfFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts at status 0, which Get shows
    ''' as PRN_STATUS_NORMAL.
    ''' </summary>
    Public Sub New()
        File.WriteAllText(StatusFile, "0")
    End Sub

    ''' <summary>
    ''' The name box and Connect are on only while disconnected, and the four listed buttons only
    ''' while connected. Cancel is off in both cases because no status-back is running.
    ''' </summary>
    Private Shared Sub AssertConnected(ByVal app As RunningProgram, ByVal connected As Boolean)
        Assert.Equal(Not connected, app.Enabled("txtPrinterName"))
        Assert.Equal(Not connected, app.Enabled("btnConnect"))
        For Each name As String In {"btnDisconnect", "btnPrint_Receipt", "btnStatus_Get", "btnStatus_Set"}
            Assert.True(connected = app.Enabled(name), name)
        Next
        Assert.False(app.Enabled("btnStatus_Cancel"))
    End Sub

    <Fact>
    Public Sub StartsDisconnectedAndExitEndsIt()
        Using app As New RunningProgram()
            Assert.Equal("Sample Program - VB.Net", app.OnUi(Function() app.Form.Text))
            Assert.Equal("AP3", app.OnUi(Function() app.Control("txtPrinterName").Text))
            AssertConnected(app, False)
            Assert.True(app.Enabled("btnExit"))
            ' ExitProgram gives False when the program thread has not ended within ten seconds.
            Assert.True(app.ExitProgram())
        End Using
    End Sub

    <Fact>
    Public Sub ConnectsOnlyToAnInstalledPrinterAndDisconnects()
        Using app As New RunningProgram()
            ' ConnectPrinter matches installed names exactly, so this name leaves every control as
            ' it was.
            app.TypeText("txtPrinterName", "NoSuchPrinter")
            app.Click("btnConnect")
            AssertConnected(app, False)
            app.TypeText("txtPrinterName", "AP3")
            app.Click("btnConnect")
            AssertConnected(app, True)
            app.Click("btnDisconnect")
            AssertConnected(app, False)
            Assert.True(app.ExitProgram())
        End Using
    End Sub

    <Fact>
    Public Sub PrintsTheReceiptOnOnePdfPage()
        ' One second back, so a PDF whose write time the file clock rounds below Date.Now still
        ' counts as new.
        Dim started As Date = Date.Now.AddSeconds(-1)
        Dim pdf As String
        Using app As New RunningProgram()
            app.Click("btnConnect")
            app.Click("btnPrint_Receipt")
            ' A file counts only once pdfinfo reports its pages, so a PDF still being written is
            ' passed over. After 30 seconds pdf stays Nothing and the NotNull check fails.
            pdf = RunningProgram.WaitFor(Function() If(Directory.Exists(PdfFolder), Directory.GetFiles(PdfFolder, "*.pdf").FirstOrDefault(Function(f) File.GetLastWriteTime(f) >= started AndAlso Run("pdfinfo", f).Contains("Pages:")), Nothing), 30)
            Assert.True(app.ExitProgram())
        End Using
        Assert.NotNull(pdf)
        Assert.Matches("Pages:\s+1\n", Run("pdfinfo", pdf))
        ' Runs of spaces from the layout become one, so each expected line matches however wide
        ' its gaps are.
        Dim text As String = Regex.Replace(Run("pdftotext", "-layout", pdf, "-"), " +", " ")
        Dim position As Integer = 0
        For Each line As String In {"* CAFE *", "Tel) 555-010-0123 Fax) 0124", "------", "ORANGE $3,500", "BUFALO WING $3,000", "POTATO $1,200", "------",
                                    "Total $7,700", "Change $2,730", "------", "{A1234567890", "Member Number : 452331949", "HAVE A NICE DAY!", "Sale Date: 07/01/03", "Time: 12:30:45"}
            ' Each search starts where the last line was found, so the lines must appear in this
            ' order.
            position = text.IndexOf(line, position)
            Assert.True(position >= 0, line)
        Next
        ' No word is drawn over another. pdftotext boxes a word with its font's whole ascent and
        ' descent, so the boxes of lines stacked one under the other share less than a point.
        Dim words As Double()() = Regex.Matches(Run("pdftotext", "-bbox", pdf, "-"), "<word xMin=""([\d.]+)"" yMin=""([\d.]+)"" xMax=""([\d.]+)"" yMax=""([\d.]+)""").
            Cast(Of Match)().Select(Function(m) m.Groups.Cast(Of Group)().Skip(1).Select(Function(g) Double.Parse(g.Value, Globalization.CultureInfo.InvariantCulture)).ToArray()).ToArray()
        ' Each pair is compared once. Two words overlap when their x ranges cross and their y
        ' ranges share more than one point; for example, y 10–22 and 21.5–33 share 0.5 and pass.
        For i As Integer = 0 To words.Length - 1
            For j As Integer = i + 1 To words.Length - 1
                Dim a As Double() = words(i), b As Double() = words(j)
                Assert.False(a(0) < b(2) AndAlso b(0) < a(2) AndAlso Math.Min(a(3), b(3)) - Math.Max(a(1), b(1)) > 1, $"words {i} and {j} overlap")
            Next
        Next
        ' The placeholder bitmap is drawn under them.
        Assert.Equal(1, Run("pdfimages", "-list", pdf).Split(ChrW(10)).Count(Function(l) l.Contains(" image ")))
    End Sub

    <Fact>
    Public Sub PrintingNeedsAConnectedPrinterAndAMissingBitmapDrawsNothing()
        Dim api As New clsSampleAPI
        ' Start_Doc fails while no printer is connected.
        Assert.False(api.Start_Doc("Print Receipt"))
        Assert.True(api.ConnectPrinter("AP3"))
        Assert.True(api.Start_Doc("Print Receipt"))
        api.Start_Page()
        ' File.ReadAllBytes throws FileNotFoundException, an IOException, so PrintBitmap returns 0
        ' and adds nothing to the page.
        Assert.Equal(0, api.PrintBitmap(0, 0, "missing.bmp"))
    End Sub

    <Fact>
    Public Sub GetShowsTheStatusOrOpenFailed()
        Using app As New RunningProgram()
            app.Click("btnConnect")
            ' The form is expected to show two boxes for 10, door open then paper out, and no
            ' third within a second.
            File.WriteAllText(StatusFile, "10")
            app.Click("btnStatus_Get")
            Assert.Equal("PRN_STATUS_DOOR_OPEN", app.NextBox())
            Assert.Equal("PRN_STATUS_PAPER_OUT", app.NextBox())
            Assert.Null(app.NextBox(1))
            File.WriteAllText(StatusFile, "0")
            app.Click("btnStatus_Get")
            Assert.Equal("PRN_STATUS_NORMAL", app.NextBox())
            ' Without the file, StatusMonitor.Open returns False, and the form reports Open failed
            ' for both Get and Set while staying connected.
            File.Delete(StatusFile)
            For Each name As String In {"btnStatus_Get", "btnStatus_Set"}
                app.Click(name)
                Assert.Equal("Open failed", app.NextBox())
            Next
            AssertConnected(app, True)
            Assert.True(app.ExitProgram())
        End Using
    End Sub

    <Fact>
    Public Sub StatusBackShowsEachChangeUntilCancelDisconnectOrExit()
        Using app As New RunningProgram()
            app.Click("btnConnect")
            ' While a status-back runs, Get and Set are off and only Cancel is on.
            app.Click("btnStatus_Set")
            Assert.False(app.Enabled("btnStatus_Get"))
            Assert.False(app.Enabled("btnStatus_Set"))
            Assert.True(app.Enabled("btnStatus_Cancel"))
            File.WriteAllText(StatusFile, "1")
            ' The monitor looks every 250 ms, so three seconds leaves room for the change to be
            ' seen and its box shown.
            Assert.Equal("PRN_STATUS_OFFLINE", app.NextBox(3))
            File.WriteAllText(StatusFile, "64")
            Assert.Equal("PRN_STATUS_MECHANICAL_ERR", app.NextBox(3))
            app.Click("btnStatus_Cancel")
            AssertConnected(app, True)
            ' Cancel sets the monitor's stop event, so this change must bring no box within 1.5
            ' seconds, about six looks.
            File.WriteAllText(StatusFile, "2")
            Assert.Null(app.NextBox(1.5))
            app.Click("btnStatus_Set")
            ' Disconnect must also stop the status-back started just before it, and Exit below
            ' must do the same.
            app.Click("btnDisconnect")
            File.WriteAllText(StatusFile, "1")
            Assert.Null(app.NextBox(1.5))
            app.Click("btnConnect")
            app.Click("btnStatus_Set")
            Assert.True(app.ExitProgram())
            File.WriteAllText(StatusFile, "2")
            Assert.Null(app.NextBox(1.5))
        End Using
    End Sub

    ' Offline hides every other flag; a mechanical error hides the autocutter and unrecoverable
    ' ones, an autocutter error the unrecoverable one, and near end hides paper out.
    <Fact>
    Public Sub StatusMessagesAreRanked()
        Using app As New RunningProgram()
            ' Each tuple holds a status, the number InterpretASBCommand must return and the
            ' messages expected, in order.
            For Each c In {(&H61, 1, "PRN_STATUS_OFFLINE"),
                           (&HF0, &HF0, "PRN_STATUS_CASHDRAWER_OPEN PRN_STATUS_MECHANICAL_ERR"),
                           (&HA6, &HA6, "PRN_STATUS_AUTOCUTTER_ERR PRN_STATUS_NEAR_END_ERR"),
                           (&H80, &H80, "PRN_STATUS_UN_RECOVERABLE_ERR")}
                ' The call runs on another task so that this thread can read and close the boxes
                ' it shows; its result is read only once no more boxes come.
                Dim result As Task(Of Integer) = Task.Run(Function() app.Form.InterpretASBCommand(c.Item1))
                Dim shown As New List(Of String)
                Dim text As String = app.NextBox()
                Do While text IsNot Nothing
                    shown.Add(text)
                    text = app.NextBox(1)
                Loop
                Assert.Equal(c.Item3, String.Join(" ", shown))
                Assert.Equal(c.Item2, result.Result)
            Next
            Assert.True(app.ExitProgram())
        End Using
    End Sub

    Private Shared Function Run(ByVal program As String, ByVal ParamArray args As String()) As String
        ' Each argument is wrapped in double quotes so that a path with spaces passes as one
        ' argument.
        Dim start As New ProcessStartInfo(program, String.Join(" ", args.Select(Function(a) """" & a & """"))) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        Using process As Process = Process.Start(start)
            ' Output is read to its end before WaitForExit, so a child with a full pipe is never
            ' left waiting for a reader.
            Dim output As String = process.StandardOutput.ReadToEnd()
            process.WaitForExit()
            Return output
        End Using
    End Function
End Class
