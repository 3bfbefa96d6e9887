' The printing and status calls that frmMain makes. Printing goes through System.Drawing.Printing
' to the connected printer; the status calls hand on to the printer's status monitor.
Public Class clsSampleAPI
    ' A status-back routine: called with the printer's status each time it changes.
    Public Delegate Function SampleCallBackDelegate(ByVal nStatus As Integer) As Integer

    ' Size in points of a font asked for with size 0.
    Private Const DEFAULT_FONT_SIZE As Integer = 10
    ' Page units (GraphicsUnit.Display) to the inch.
    Private Const UNITS_PER_INCH As Single = 100

    Private PrinterName As String
    Private DocName As String
    Private Pages As List(Of List(Of Action(Of Graphics)))
    Private Page As List(Of Action(Of Graphics))
    Private Monitor As New Stubs.StatusMonitor
    Private StatusBack As SampleCallBackDelegate

#Region "Printer"
    ' Succeeds only for an installed printer.
    Public Function ConnectPrinter(ByVal name As String) As Boolean
        For Each installed As String In PrinterSettings.InstalledPrinters
            If installed = name Then
                PrinterName = name
                Return True
            End If
        Next
        Return False
    End Function

    Public Sub DisconnectPrinter()
        PrinterName = Nothing
    End Sub

    ' Pages drawn until End_Doc print as one document under docName.
    Public Function Start_Doc(ByVal docName As String) As Boolean
        If PrinterName Is Nothing Then Return False
        Me.DocName = docName
        Pages = New List(Of List(Of Action(Of Graphics)))
        Return True
    End Function

    Public Sub Start_Page()
        Page = New List(Of Action(Of Graphics))
    End Sub

    Public Sub End_Page()
        Pages.Add(Page)
    End Sub

    Public Sub End_Doc()
        Using doc As New PrintDocument
            doc.PrinterSettings.PrinterName = PrinterName
            doc.DocumentName = DocName
            Dim index As Integer = 0
            AddHandler doc.PrintPage,
                Sub(sender As Object, e As PrintPageEventArgs)
                    For Each draw As Action(Of Graphics) In Pages(index)
                        draw(e.Graphics)
                    Next
                    index += 1
                    e.HasMorePages = index < Pages.Count
                End Sub
            doc.Print()
        End Using
    End Sub
#End Region

#Region "Drawing"
    ' Each Print* call draws at (X, Y) in page units and returns the height that it takes.
    Public Function PrintDeviceFont(ByVal X As Integer, ByVal Y As Integer, ByVal fontName As String, ByVal size As Integer, ByVal text As String) As Integer
        Return PrintText(X, Y, fontName, size, FontStyle.Regular, 0, text)
    End Function

    Public Function PrintTrueFont(ByVal X As Integer, ByVal Y As Integer, ByVal fontName As String, ByVal size As Integer, ByVal text As String,
                                  ByVal bold As Boolean, ByVal rotation As Integer, ByVal italic As Boolean, ByVal underline As Boolean) As Integer
        Dim style As FontStyle = FontStyle.Regular
        If bold Then style = style Or FontStyle.Bold
        If italic Then style = style Or FontStyle.Italic
        If underline Then style = style Or FontStyle.Underline
        Return PrintText(X, Y, fontName, size, style, rotation, text)
    End Function

    ' rotation is in degrees, clockwise about (X, Y).
    Private Function PrintText(ByVal X As Integer, ByVal Y As Integer, ByVal fontName As String, ByVal size As Integer,
                               ByVal style As FontStyle, ByVal rotation As Integer, ByVal text As String) As Integer
        Dim font As New Font(fontName, If(size = 0, DEFAULT_FONT_SIZE, size), style)
        Page.Add(Sub(g As Graphics)
                     Dim state As Drawing2D.GraphicsState = g.Save()
                     g.TranslateTransform(X, Y)
                     g.RotateTransform(rotation)
                     g.DrawString(text, font, Brushes.Black, 0, 0)
                     g.Restore(state)
                 End Sub)
        Return CInt(Math.Ceiling(font.GetHeight(UNITS_PER_INCH)))
    End Function

    ' Draws the image file a pixel to a page unit; a file that cannot be read draws nothing.
    Public Function PrintBitmap(ByVal X As Integer, ByVal Y As Integer, ByVal path As String) As Integer
        Dim bitmap As Image
        Try
            ' Read through a stream, which MONO_IOMAP lets take a path with backslashes.
            bitmap = Image.FromStream(New MemoryStream(File.ReadAllBytes(path)))
        Catch ex As IOException
            Return 0
        End Try
        Page.Add(Sub(g As Graphics) g.DrawImage(bitmap, X, Y, bitmap.Width, bitmap.Height))
        Return bitmap.Height
    End Function
#End Region

#Region "Status"
    Public Function BidiOpenMonPrinter(ByVal name As String) As Boolean
        Return Monitor.Open(name)
    End Function

    Public Function BidiGetStatus() As Integer
        Return Monitor.GetStatus()
    End Function

    ' The routine is kept for as long as it is set.
    Public Sub BidiSetStatusBackFunction(ByVal func As SampleCallBackDelegate)
        StatusBack = func
        Monitor.SetStatusBackFunction(AddressOf StatusBack.Invoke)
    End Sub

    Public Sub BidiCloseMonPrinter()
        Monitor.Close()
        StatusBack = Nothing
    End Sub
#End Region
End Class
