Namespace Tester
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
		Me.components = New System.ComponentModel.Container()
		Me.Button1 = New System.Windows.Forms.Button()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.gb1 = New System.Windows.Forms.GroupBox()
		Me.url_tb = New System.Windows.Forms.ComboBox()
		Me.lb1 = New System.Windows.Forms.Label()
		Me.Button3 = New System.Windows.Forms.Button()
		Me.Button2 = New System.Windows.Forms.Button()
		Me.method_cb = New System.Windows.Forms.ComboBox()
		Me.data_tb = New System.Windows.Forms.TextBox()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.gb2 = New System.Windows.Forms.GroupBox()
		Me.wb1 = New System.Windows.Forms.WebBrowser()
		Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
		Me.Button4 = New System.Windows.Forms.Button()
		Me.gb1.SuspendLayout()
		Me.gb2.SuspendLayout()
		Me.SuspendLayout()
		'
		'Button1
		'
		Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Button1.Location = New System.Drawing.Point(719, 132)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(75, 22)
		Me.Button1.TabIndex = 1
		Me.Button1.Text = "Send"
		Me.Button1.UseVisualStyleBackColor = True
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(19, 21)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(68, 23)
		Me.Label1.TabIndex = 2
		Me.Label1.Text = "Url:"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'gb1
		'
		Me.gb1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.gb1.Controls.Add(Me.url_tb)
		Me.gb1.Controls.Add(Me.lb1)
		Me.gb1.Controls.Add(Me.Button3)
		Me.gb1.Controls.Add(Me.Button2)
		Me.gb1.Controls.Add(Me.method_cb)
		Me.gb1.Controls.Add(Me.data_tb)
		Me.gb1.Controls.Add(Me.Label3)
		Me.gb1.Controls.Add(Me.Label2)
		Me.gb1.Controls.Add(Me.Label1)
		Me.gb1.Controls.Add(Me.Button1)
		Me.gb1.Location = New System.Drawing.Point(12, 12)
		Me.gb1.Name = "gb1"
		Me.gb1.Size = New System.Drawing.Size(800, 163)
		Me.gb1.TabIndex = 3
		Me.gb1.TabStop = False
		Me.gb1.Text = "Request"
		'
		'url_tb
		'
		Me.url_tb.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.url_tb.FormattingEnabled = True
		Me.url_tb.Items.AddRange(New Object() {"http://localhost:3000", "http://localhost:3000/core/test", "http://localhost:1337", "http://localhost:1337/core/test"})
		Me.url_tb.Location = New System.Drawing.Point(93, 23)
		Me.url_tb.Name = "url_tb"
		Me.url_tb.Size = New System.Drawing.Size(699, 20)
		Me.url_tb.TabIndex = 9
		'
		'lb1
		'
		Me.lb1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lb1.Location = New System.Drawing.Point(717, 46)
		Me.lb1.Name = "lb1"
		Me.lb1.Size = New System.Drawing.Size(77, 23)
		Me.lb1.TabIndex = 8
		Me.lb1.Text = "Offline"
		Me.lb1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Button3
		'
		Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Button3.Location = New System.Drawing.Point(719, 76)
		Me.Button3.Name = "Button3"
		Me.Button3.Size = New System.Drawing.Size(75, 22)
		Me.Button3.TabIndex = 7
		Me.Button3.Text = "Start Server"
		Me.Button3.UseVisualStyleBackColor = True
		'
		'Button2
		'
		Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Button2.Location = New System.Drawing.Point(719, 104)
		Me.Button2.Name = "Button2"
		Me.Button2.Size = New System.Drawing.Size(75, 22)
		Me.Button2.TabIndex = 6
		Me.Button2.Text = "Kill Server"
		Me.Button2.UseVisualStyleBackColor = True
		'
		'method_cb
		'
		Me.method_cb.FormattingEnabled = True
		Me.method_cb.Items.AddRange(New Object() {"GET", "POST", "PUT", "PATCH", "DELETE"})
		Me.method_cb.Location = New System.Drawing.Point(93, 46)
		Me.method_cb.Name = "method_cb"
		Me.method_cb.Size = New System.Drawing.Size(121, 20)
		Me.method_cb.TabIndex = 4
		'
		'data_tb
		'
		Me.data_tb.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.data_tb.Location = New System.Drawing.Point(93, 69)
		Me.data_tb.Multiline = True
		Me.data_tb.Name = "data_tb"
		Me.data_tb.ScrollBars = System.Windows.Forms.ScrollBars.Both
		Me.data_tb.Size = New System.Drawing.Size(620, 85)
		Me.data_tb.TabIndex = 5
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(19, 67)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(68, 23)
		Me.Label3.TabIndex = 4
		Me.Label3.Text = "Data:"
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(19, 44)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(68, 23)
		Me.Label2.TabIndex = 3
		Me.Label2.Text = "Method:"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'gb2
		'
		Me.gb2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.gb2.Controls.Add(Me.wb1)
		Me.gb2.Location = New System.Drawing.Point(12, 181)
		Me.gb2.Name = "gb2"
		Me.gb2.Size = New System.Drawing.Size(800, 421)
		Me.gb2.TabIndex = 4
		Me.gb2.TabStop = False
		Me.gb2.Text = "Response"
		'
		'wb1
		'
		Me.wb1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.wb1.Location = New System.Drawing.Point(3, 18)
		Me.wb1.MinimumSize = New System.Drawing.Size(20, 20)
		Me.wb1.Name = "wb1"
		Me.wb1.ScriptErrorsSuppressed = True
		Me.wb1.Size = New System.Drawing.Size(794, 400)
		Me.wb1.TabIndex = 0
		'
		'Timer1
		'
		Me.Timer1.Enabled = True
		Me.Timer1.Interval = 1000
		'
		'Button4
		'
		Me.Button4.Location = New System.Drawing.Point(0, 0)
		Me.Button4.Name = "Button4"
		Me.Button4.Size = New System.Drawing.Size(75, 23)
		Me.Button4.TabIndex = 5
		Me.Button4.Text = "Button4"
		Me.Button4.UseVisualStyleBackColor = True
		'
		'Form1
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(824, 614)
		Me.Controls.Add(Me.Button4)
		Me.Controls.Add(Me.gb2)
		Me.Controls.Add(Me.gb1)
		Me.Name = "Form1"
		Me.Text = "ElvaRex API Tester"
		Me.gb1.ResumeLayout(False)
		Me.gb1.PerformLayout()
		Me.gb2.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents gb1 As System.Windows.Forms.GroupBox
	Friend WithEvents method_cb As System.Windows.Forms.ComboBox
	Friend WithEvents data_tb As System.Windows.Forms.TextBox
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents gb2 As System.Windows.Forms.GroupBox
	Friend WithEvents wb1 As System.Windows.Forms.WebBrowser
	Friend WithEvents Button3 As System.Windows.Forms.Button
	Friend WithEvents Button2 As System.Windows.Forms.Button
	Friend WithEvents lb1 As System.Windows.Forms.Label
	Friend WithEvents Timer1 As System.Windows.Forms.Timer
	Friend WithEvents url_tb As ComboBox
	Friend WithEvents Button4 As Button
End Class
End Namespace
