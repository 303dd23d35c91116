<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.ButtonOpen = New System.Windows.Forms.Button()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.TextBoxReciveStr = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ComboBoxComPort = New System.Windows.Forms.ComboBox()
        Me.TimerDispUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.TextBoxRunNo = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBoxLapNo = New System.Windows.Forms.TextBox()
        Me.TextBoxRecivedSize = New System.Windows.Forms.TextBox()
        Me.PanelRecive = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'SerialPort1
        '
        Me.SerialPort1.BaudRate = 115200
        '
        'ButtonOpen
        '
        Me.ButtonOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOpen.Location = New System.Drawing.Point(298, 138)
        Me.ButtonOpen.Name = "ButtonOpen"
        Me.ButtonOpen.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOpen.TabIndex = 65
        Me.ButtonOpen.Text = "Open"
        Me.ButtonOpen.UseVisualStyleBackColor = True
        '
        'ButtonClose
        '
        Me.ButtonClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonClose.Enabled = False
        Me.ButtonClose.Location = New System.Drawing.Point(379, 138)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Size = New System.Drawing.Size(75, 23)
        Me.ButtonClose.TabIndex = 63
        Me.ButtonClose.Text = "Close"
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'TextBoxReciveStr
        '
        Me.TextBoxReciveStr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxReciveStr.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBoxReciveStr.Location = New System.Drawing.Point(12, 85)
        Me.TextBoxReciveStr.Name = "TextBoxReciveStr"
        Me.TextBoxReciveStr.ReadOnly = True
        Me.TextBoxReciveStr.Size = New System.Drawing.Size(440, 19)
        Me.TextBoxReciveStr.TabIndex = 66
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label8.Location = New System.Drawing.Point(12, 9)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(53, 12)
        Me.Label8.TabIndex = 68
        Me.Label8.Text = "Com Port"
        '
        'ComboBoxComPort
        '
        Me.ComboBoxComPort.Font = New System.Drawing.Font("MS UI Gothic", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBoxComPort.FormattingEnabled = True
        Me.ComboBoxComPort.Location = New System.Drawing.Point(11, 24)
        Me.ComboBoxComPort.Name = "ComboBoxComPort"
        Me.ComboBoxComPort.Size = New System.Drawing.Size(164, 43)
        Me.ComboBoxComPort.TabIndex = 67
        '
        'TimerDispUpdate
        '
        Me.TimerDispUpdate.Interval = 500
        '
        'TextBoxRunNo
        '
        Me.TextBoxRunNo.Font = New System.Drawing.Font("MS UI Gothic", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBoxRunNo.Location = New System.Drawing.Point(14, 126)
        Me.TextBoxRunNo.Name = "TextBoxRunNo"
        Me.TextBoxRunNo.ReadOnly = True
        Me.TextBoxRunNo.Size = New System.Drawing.Size(95, 42)
        Me.TextBoxRunNo.TabIndex = 69
        Me.TextBoxRunNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(15, 70)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 12)
        Me.Label1.TabIndex = 70
        Me.Label1.Text = "Recive Data"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(15, 111)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(43, 12)
        Me.Label2.TabIndex = 71
        Me.Label2.Text = "Run No"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(116, 111)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 12)
        Me.Label3.TabIndex = 73
        Me.Label3.Text = "Lap No"
        '
        'TextBoxLapNo
        '
        Me.TextBoxLapNo.Font = New System.Drawing.Font("MS UI Gothic", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBoxLapNo.Location = New System.Drawing.Point(115, 126)
        Me.TextBoxLapNo.Name = "TextBoxLapNo"
        Me.TextBoxLapNo.ReadOnly = True
        Me.TextBoxLapNo.Size = New System.Drawing.Size(95, 42)
        Me.TextBoxLapNo.TabIndex = 72
        Me.TextBoxLapNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TextBoxRecivedSize
        '
        Me.TextBoxRecivedSize.Font = New System.Drawing.Font("MS UI Gothic", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBoxRecivedSize.Location = New System.Drawing.Point(181, 24)
        Me.TextBoxRecivedSize.Name = "TextBoxRecivedSize"
        Me.TextBoxRecivedSize.ReadOnly = True
        Me.TextBoxRecivedSize.Size = New System.Drawing.Size(132, 42)
        Me.TextBoxRecivedSize.TabIndex = 74
        Me.TextBoxRecivedSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'PanelRecive
        '
        Me.PanelRecive.BackColor = System.Drawing.Color.Black
        Me.PanelRecive.Location = New System.Drawing.Point(319, 24)
        Me.PanelRecive.Name = "PanelRecive"
        Me.PanelRecive.Size = New System.Drawing.Size(133, 42)
        Me.PanelRecive.TabIndex = 75
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(179, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(78, 12)
        Me.Label4.TabIndex = 76
        Me.Label4.Text = "Recive Length"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label5.Location = New System.Drawing.Point(317, 9)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(38, 12)
        Me.Label5.TabIndex = 77
        Me.Label5.Text = "Status"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(466, 180)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.PanelRecive)
        Me.Controls.Add(Me.TextBoxRecivedSize)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TextBoxLapNo)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBoxRunNo)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.ComboBoxComPort)
        Me.Controls.Add(Me.TextBoxReciveStr)
        Me.Controls.Add(Me.ButtonOpen)
        Me.Controls.Add(Me.ButtonClose)
        Me.Name = "Form1"
        Me.Text = "Smart Telemetry Recoder"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents ButtonOpen As System.Windows.Forms.Button
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents TextBoxReciveStr As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxComPort As System.Windows.Forms.ComboBox
    Friend WithEvents TimerDispUpdate As System.Windows.Forms.Timer
    Friend WithEvents TextBoxRunNo As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBoxLapNo As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxRecivedSize As System.Windows.Forms.TextBox
    Friend WithEvents PanelRecive As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label

End Class
