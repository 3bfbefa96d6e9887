''' <summary>
''' A Windows form that drives a receipt printer through one clsSampleAPI instance. It connects by
''' the name typed in txtPrinterName, prints a fixed receipt layout, and reads the printer's
''' status-back bitmask. EnableCtrls keeps the buttons in step with the connection state. Status Get
''' opens a monitor channel with BidiOpenMonPrinter and closes it after one read, while Set keeps it
''' open and registers callbackFunc until Cancel, Disconnect or form close calls BidiCloseMonPrinter
''' and clears the delegate. Every status value, whether read on demand or passed to the callback,
''' goes through InterpretASBCommand, which shows a message box for each condition it reports.
''' </summary>
Public Class frmMain

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' bConnect is True only after a successful ConnectPrinter. The name box and Connect are locked
    ''' while connected so the open printer's name cannot be edited. Cancel always starts disabled,
    ''' and only btnStatus_Set_Click turns it on.
    ''' </summary>
    Private Sub EnableCtrls(ByVal bConnect As Boolean)
        txtPrinterName.Enabled = Not bConnect
        btnConnect.Enabled = Not bConnect
        btnDisconnect.Enabled = bConnect

        ' Web Print
        btnPrint_Receipt.Enabled = bConnect

        ' StatusBack
        btnStatus_Get.Enabled = bConnect
        btnStatus_Set.Enabled = bConnect
        btnStatus_Cancel.Enabled = False
    End Sub

#Region "Connect/Disconnect"
    ''' <summary>
    ''' The controls change only when ConnectPrinter returns True, so a failed connect leaves the
    ''' form as it was.
    ''' </summary>
    Private Sub btnConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConnect.Click
        'printerOpen
        If SampleAPI.ConnectPrinter(txtPrinterName.Text.Trim()) = True Then
            EnableCtrls(True)
        End If
    End Sub
    Private Sub btnDisconnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisconnect.Click
        ' Disconnect also closes the status monitor and drops the delegate, so a callback
        ' registered by Set does not outlive the connection; BidiCloseMonPrinter is called whether
        ' or not a monitor was opened.
        SampleAPI.DisconnectPrinter()
        EnableCtrls(False)
        Cursor.Current = Cursors.WaitCursor

        SampleAPI.BidiCloseMonPrinter()

        callbackFunc = Nothing
        Cursor.Current = Cursors.Default
    End Sub
#End Region

#Region "Printing Samples"
    ''' <summary>
    ''' Y is the top of the next line and is advanced by the height H that the previous print call
    ''' returned. For example, if a FontA11 line returns 20, the next line prints 20 units lower.
    ''' </summary>
    Private Sub btnPrint_Receipt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint_Receipt.Click
        Dim X As Integer = 0
        Dim Y As Integer = 0
        Dim H As Integer = 0

        ' If Start_Doc fails, the handler returns before Start_Page, so no page, End_Page or
        ' End_Doc call follows.
        If SampleAPI.Start_Doc("Print Receipt") = False Then
            Exit Sub
        End If

        SampleAPI.Start_Page()

        Y = Y + H
        H = SampleAPI.PrintDeviceFont(X, Y, "FontControl", 0, "x")
        Y = Y + H
        H = SampleAPI.PrintDeviceFont(X, Y, "FontA22", 0, "* CAFE *")
        Y = Y + H
        H = SampleAPI.PrintDeviceFont(X, Y, "FontA11", 0, "Tel) 555-010-0123 Fax) 0124")
        Y = Y + H
        H = SampleAPI.PrintDeviceFont(X, Y, "FontControl", 0, "w")
        ' Doubling H leaves one blank line-height before the separator: with H = 20, Y advances by
        ' 40.
        Y = Y + H * 2
        H = SampleAPI.PrintDeviceFont(X, Y, "FontA11", 0, "------------------------------------------")
        Y = Y + H
        H = SampleAPI.PrintDeviceFont(X, Y, "FontA11", 0, "ORANGE                              $3,500")
        Y = Y + H
        H = SampleAPI.PrintDeviceFont(X, Y, "FontA11", 0, "BUFALO WING                         $3,000")
        Y = Y + H
        H = SampleAPI.PrintDeviceFont(X, Y, "FontA11", 0, "POTATO                              $1,200")
        Y = Y + H
        H = SampleAPI.PrintDeviceFont(X, Y, "FontA11", 0, "------------------------------------------")
        Y = Y + H
        H = SampleAPI.PrintDeviceFont(X, Y, "FontA11", 0, "Total                               $7,700")
        Y = Y + H
        H = SampleAPI.PrintDeviceFont(X, Y, "FontA11", 0, "Tax 6%                                $470")
        Y = Y + H
        H = SampleAPI.PrintDeviceFont(X, Y, "FontA11", 0, "Member Discount                       $900")
        Y = Y + H
        H = SampleAPI.PrintDeviceFont(X, Y, "FontA11", 0, "Money received                     $10,000")
        Y = Y + H
        H = SampleAPI.PrintDeviceFont(X, Y, "FontA11", 0, "Change                              $2,730")
        Y = Y + H
        H = SampleAPI.PrintDeviceFont(X, Y, "FontA11", 0, "------------------------------------------")
        Y = Y + H
        H = SampleAPI.PrintDeviceFont(X, Y, "FontControl", 0, "x")
        Y = Y + H
        H = SampleAPI.PrintDeviceFont(X, Y, "Barcode1", 0, "{A1234567890")

        ' The TrueType lines are indented to X = 80, and that offset stays for all four of them.
        X = 80
        Y = Y + H
        H = SampleAPI.PrintTrueFont(X, Y, "Arial", 10, "Member Number : 452331949", False, 0, True, False)
        Y = Y + H
        H = SampleAPI.PrintTrueFont(X, Y, "Arial", 10, "HAVE A NICE DAY!", False, 0, True, False)
        Y = Y + H
        H = SampleAPI.PrintTrueFont(X, Y, "Arial", 10, "Sale Date: 07/01/03", False, 0, True, False)
        Y = Y + H
        H = SampleAPI.PrintTrueFont(X, Y, "Arial", 10, "Time: 12:30:45", False, 0, True, False)

        X = 130
        ' The image sits two line-heights below the last text line, at X = 130.
        Y = Y + (H * 2)
        ' The relative path is resolved against the process's current directory, not against the
        ' executable's folder.
        H = SampleAPI.PrintBitmap(X, Y, ".\\free.bmp")

        ' End_Page and then End_Doc close the page and document opened above, in reverse order of
        ' opening.
        SampleAPI.End_Page()

        'doc end
        SampleAPI.End_Doc()
    End Sub

#End Region


    ''' <summary>
    ''' Closing raises FormClosed, which does the disconnect and monitor cleanup.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' This repeats the Disconnect cleanup so that closing the window while connected or monitoring
    ''' leaves nothing open, then releases the API object.
    ''' </summary>
    Private Sub frmMain_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        SampleAPI.DisconnectPrinter()

        Cursor.Current = Cursors.WaitCursor
        SampleAPI.BidiCloseMonPrinter()
        callbackFunc = Nothing
        Cursor.Current = Cursors.Default

        SampleAPI = Nothing
    End Sub


#Region "Status-Back Function "
    ''' <summary>
    ''' This single instance serves both the print connection and the status monitor for every
    ''' handler.
    ''' </summary>
    Private SampleAPI As New clsSampleAPI
    ''' <summary>
    ''' This field keeps the registered delegate referenced while the monitor is open; each close
    ''' path resets it to Nothing after BidiCloseMonPrinter.
    ''' </summary>
    Private callbackFunc As clsSampleAPI.SampleCallBackDelegate = Nothing

    'Asb Status
    '	: Asb means "Auto Status Back".
    '	  When The printer status is changed, Status-Back routine is called in this program.

    ' Bit 0                Bit 1             Bit 2             Bit 3         Bit 4                 Bit 5                 Bit 6
    ' 1: offline           1: paper empty    1: paper near end 1: Door open  1: cash drawer open   1: autocutter error   1: mechnical error
    ' 0: not offline       0: paper poresent 0: not printing   0: Door close 0: cash drawer close  0: autocutter normal  0: mechnical normal
    Public Const PRN_STATUS_NORMAL As Integer = &H0               ' Normal state
    ''' <summary>
    ''' The constants are single bits, so a status value can combine them: &amp;H0A means door open
    ''' plus paper out.
    ''' </summary>
    Public Const PRN_STATUS_OFFLINE As Integer = &H1              ' Printer is offline.
    Public Const PRN_STATUS_PAPER_OUT As Integer = &H2                 ' No paper (Not Near-End)
    Public Const PRN_STATUS_NEAR_END_ERR As Integer = &H4            ' The near paper-end detector approaching to PAPER-END position is detected.(for 912,Z-var)
    Public Const PRN_STATUS_DOOR_OPEN As Integer = &H8                      ' Printer cover is open.(for 912)
    Public Const PRN_STATUS_CASHDRAWER_OPEN As Integer = &H10           ' Cash drawer is open.(for 912)
    Public Const PRN_STATUS_AUTOCUTTER_ERR As Integer = &H20            ' Autocutter is in error state.  
    Public Const PRN_STATUS_MECHANICAL_ERR As Integer = &H40            ' The printer mechanism is in error state.
    ''' <summary>
    ''' This is bit 7, which the table above does not list. It is reported only when bits 5 and 6
    ''' are both clear.
    ''' </summary>
    Public Const PRN_STATUS_UN_RECOVERABLE_ERR As Integer = &H80            ' An unrecoverable error occurred.

    ' Interpret Status-Back information.
    Public Function InterpretASBCommand(ByVal nStatus As Integer) As Integer

        ' PRN_STATUS_NORMAL
        If nStatus = PRN_STATUS_NORMAL Then
            ' Zero means no bit is set, so the function returns early with 0.
            MessageBox.Show("PRN_STATUS_NORMAL", "SAMPLE", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return PRN_STATUS_NORMAL
        End If

        ' PRN_STATUS_OFFLINE
        If ((nStatus) And (PRN_STATUS_OFFLINE)) <> 0 Then
            ' Offline overrides everything else. &H09 shows only OFFLINE and returns 1, not 9, so
            ' the door bit goes unreported.
            MessageBox.Show("PRN_STATUS_OFFLINE", "SAMPLE", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return PRN_STATUS_OFFLINE
        End If

        ' Printer is online/available but may have other problems as follows.
        ' PRN_STATUS_DOOR_OPEN
        If ((nStatus) And (PRN_STATUS_DOOR_OPEN)) <> 0 Then
            ' Door-open and drawer-open are checked independently, so both messages can appear.
            MessageBox.Show("PRN_STATUS_DOOR_OPEN", "SAMPLE", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        ' PRN_STATUS_CASHDRAWER_OPEN
        If ((nStatus) And (PRN_STATUS_CASHDRAWER_OPEN)) <> 0 Then
            MessageBox.Show("PRN_STATUS_CASHDRAWER_OPEN", "SAMPLE", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        ' Mechanical, autocutter and unrecoverable form a priority chain in which only the first
        ' set bit is shown: &H60 shows MECHANICAL alone.
        If ((nStatus) And (PRN_STATUS_MECHANICAL_ERR)) <> 0 Then
            MessageBox.Show("PRN_STATUS_MECHANICAL_ERR", "SAMPLE", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' PRN_STATUS_AUTOCUTTER_ERR
            If ((nStatus) And (PRN_STATUS_AUTOCUTTER_ERR)) <> 0 Then
                MessageBox.Show("PRN_STATUS_AUTOCUTTER_ERR", "SAMPLE", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ' PRN_STATUS_UN_RECOVERABLE_ERR
                If ((nStatus) And (PRN_STATUS_UN_RECOVERABLE_ERR)) <> 0 Then
                    MessageBox.Show("PRN_STATUS_UN_RECOVERABLE_ERR", "SAMPLE", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            End If

        End If

        ' PRN_STATUS_NEAR_END_ERR
        If ((nStatus) And (PRN_STATUS_NEAR_END_ERR)) <> 0 Then
            ' Near-end hides paper-out: &H06 shows only NEAR_END.
            MessageBox.Show("PRN_STATUS_NEAR_END_ERR", "SAMPLE", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' PRN_STATUS_PAPER_OUT
            If ((nStatus) And (PRN_STATUS_PAPER_OUT)) <> 0 Then
                MessageBox.Show("PRN_STATUS_PAPER_OUT", "SAMPLE", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If

        ' When the printer is online, the whole mask is returned unchanged. &H0A returns 10 after
        ' showing the door and paper-out messages.
        Return (nStatus)
    End Function

    ''' <summary>
    ''' This method matches SampleCallBackDelegate so it can be registered. It forwards the pushed
    ''' status and returns the interpreted value to the caller of the callback.
    ''' </summary>
    Public Function CallBackServiceMethod(ByVal nStatus As Integer) As Integer
        Return InterpretASBCommand(nStatus)
    End Function

    Private Sub btnStatus_Get_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStatus_Get.Click
        ' The monitor is opened by name, separately from ConnectPrinter, and is closed right after
        ' one BidiGetStatus read so that no channel stays open.
        If SampleAPI.BidiOpenMonPrinter(txtPrinterName.Text.Trim()) = True Then

            ' Get the printer Status-Back information immediately.
            InterpretASBCommand(SampleAPI.BidiGetStatus)

            SampleAPI.BidiCloseMonPrinter()
        Else
            MsgBox("Open failed")
        End If
    End Sub

    Private Sub btnStatus_Set_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStatus_Set.Click
        If SampleAPI.BidiOpenMonPrinter(txtPrinterName.Text.Trim()) = True Then

            ' Set Status-Back rutine.(when the printer status is changed, call-back routine is called.)
            callbackFunc = AddressOf CallBackServiceMethod
            ' The monitor stays open after registration. Get and Set are disabled so that no
            ' second open happens while it is active.
            SampleAPI.BidiSetStatusBackFunction(callbackFunc)

            btnStatus_Get.Enabled = False
            btnStatus_Set.Enabled = False
            btnStatus_Cancel.Enabled = True
        Else
            MsgBox("Open failed")
        End If
    End Sub

    Private Sub btnStatus_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStatus_Cancel.Click
        Cursor.Current = Cursors.WaitCursor

        ' The monitor is closed before the delegate is cleared, so callbackFunc stays referenced
        ' until no more callbacks can be made.
        SampleAPI.BidiCloseMonPrinter()
        callbackFunc = Nothing

        Cursor.Current = Cursors.Default

        ' Get and Set are enabled again and Cancel is disabled, which returns the buttons to the
        ' state EnableCtrls(True) sets.
        btnStatus_Get.Enabled = True
        btnStatus_Set.Enabled = True
        btnStatus_Cancel.Enabled = False
    End Sub

#End Region

End Class
