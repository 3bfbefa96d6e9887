<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btnDisconnect = New System.Windows.Forms.Button
        Me.btnConnect = New System.Windows.Forms.Button
        Me.txtPrinterName = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.btnPrint_Receipt = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.btnStatus_Cancel = New System.Windows.Forms.Button
        Me.btnStatus_Set = New System.Windows.Forms.Button
        Me.btnStatus_Get = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnDisconnect)
        Me.GroupBox1.Controls.Add(Me.btnConnect)
        Me.GroupBox1.Controls.Add(Me.txtPrinterName)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(336, 119)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Connection"
        '
        'btnDisconnect
        '
        Me.btnDisconnect.Enabled = False
        Me.btnDisconnect.Location = New System.Drawing.Point(197, 62)
        Me.btnDisconnect.Name = "btnDisconnect"
        Me.btnDisconnect.Size = New System.Drawing.Size(126, 31)
        Me.btnDisconnect.TabIndex = 2
        Me.btnDisconnect.Text = "Disconnect Printer"
        Me.btnDisconnect.UseVisualStyleBackColor = True
        '
        'btnConnect
        '
        Me.btnConnect.Location = New System.Drawing.Point(61, 62)
        Me.btnConnect.Name = "btnConnect"
        Me.btnConnect.Size = New System.Drawing.Size(126, 31)
        Me.btnConnect.TabIndex = 2
        Me.btnConnect.Text = "Connect Printer"
        Me.btnConnect.UseVisualStyleBackColor = True
        '
        'txtPrinterName
        '
        Me.txtPrinterName.Location = New System.Drawing.Point(123, 23)
        Me.txtPrinterName.Name = "txtPrinterName"
        Me.txtPrinterName.Size = New System.Drawing.Size(199, 21)
        Me.txtPrinterName.TabIndex = 1
        Me.txtPrinterName.Text = "AP3"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(105, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "PRINTER NAME : "
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.btnPrint_Receipt)
        Me.GroupBox4.Location = New System.Drawing.Point(7, 129)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(249, 76)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        '
        'btnPrint_Receipt
        '
        Me.btnPrint_Receipt.Enabled = False
        Me.btnPrint_Receipt.Location = New System.Drawing.Point(29, 20)
        Me.btnPrint_Receipt.Name = "btnPrint_Receipt"
        Me.btnPrint_Receipt.Size = New System.Drawing.Size(183, 42)
        Me.btnPrint_Receipt.TabIndex = 0
        Me.btnPrint_Receipt.Text = "Print Receipt"
        Me.btnPrint_Receipt.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(350, 225)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(249, 49)
        Me.btnExit.TabIndex = 4
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnStatus_Cancel)
        Me.GroupBox2.Controls.Add(Me.btnStatus_Set)
        Me.GroupBox2.Controls.Add(Me.btnStatus_Get)
        Me.GroupBox2.Location = New System.Drawing.Point(350, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(251, 201)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "StatusBack Function"
        '
        'btnStatus_Cancel
        '
        Me.btnStatus_Cancel.Enabled = False
        Me.btnStatus_Cancel.Location = New System.Drawing.Point(17, 144)
        Me.btnStatus_Cancel.Name = "btnStatus_Cancel"
        Me.btnStatus_Cancel.Size = New System.Drawing.Size(217, 42)
        Me.btnStatus_Cancel.TabIndex = 0
        Me.btnStatus_Cancel.Text = "Cancel Status-Back Function"
        Me.btnStatus_Cancel.UseVisualStyleBackColor = True
        '
        'btnStatus_Set
        '
        Me.btnStatus_Set.Enabled = False
        Me.btnStatus_Set.Location = New System.Drawing.Point(17, 90)
        Me.btnStatus_Set.Name = "btnStatus_Set"
        Me.btnStatus_Set.Size = New System.Drawing.Size(217, 42)
        Me.btnStatus_Set.TabIndex = 0
        Me.btnStatus_Set.Text = "Set Status-Back Function"
        Me.btnStatus_Set.UseVisualStyleBackColor = True
        '
        'btnStatus_Get
        '
        Me.btnStatus_Get.Enabled = False
        Me.btnStatus_Get.Location = New System.Drawing.Point(17, 36)
        Me.btnStatus_Get.Name = "btnStatus_Get"
        Me.btnStatus_Get.Size = New System.Drawing.Size(217, 42)
        Me.btnStatus_Get.TabIndex = 0
        Me.btnStatus_Get.Text = "Get Printer-Status"
        Me.btnStatus_Get.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(613, 291)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sample Program - VB.Net"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnDisconnect As System.Windows.Forms.Button
    Friend WithEvents btnConnect As System.Windows.Forms.Button
    Friend WithEvents txtPrinterName As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents btnPrint_Receipt As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnStatus_Cancel As System.Windows.Forms.Button
    Friend WithEvents btnStatus_Set As System.Windows.Forms.Button
    Friend WithEvents btnStatus_Get As System.Windows.Forms.Button

End Class
