<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VbDisplayForm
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
		Me.SampleLab = New System.Windows.Forms.Label()
		Me.StopBtn = New System.Windows.Forms.Button()
		Me.Chan0Lab = New System.Windows.Forms.Label()
		Me.Chan1Lab = New System.Windows.Forms.Label()
		Me.Chan2Lab = New System.Windows.Forms.Label()
		Me.Chan3Lab = New System.Windows.Forms.Label()
		Me.Chan4Lab = New System.Windows.Forms.Label()
		Me.Chan5Lab = New System.Windows.Forms.Label()
		Me.Chan6Lab = New System.Windows.Forms.Label()
		Me.Chan7Lab = New System.Windows.Forms.Label()
		Me.Data0Lab = New System.Windows.Forms.Label()
		Me.Data1Lab = New System.Windows.Forms.Label()
		Me.Data2Lab = New System.Windows.Forms.Label()
		Me.Data3Lab = New System.Windows.Forms.Label()
		Me.Data4Lab = New System.Windows.Forms.Label()
		Me.Data5Lab = New System.Windows.Forms.Label()
		Me.Data6Lab = New System.Windows.Forms.Label()
		Me.Data7Lab = New System.Windows.Forms.Label()
		Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
		Me.SuspendLayout()
		'
		'SampleLab
		'
		Me.SampleLab.AutoSize = True
		Me.SampleLab.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SampleLab.Location = New System.Drawing.Point(110, 22)
		Me.SampleLab.Name = "SampleLab"
		Me.SampleLab.Size = New System.Drawing.Size(150, 31)
		Me.SampleLab.TabIndex = 0
		Me.SampleLab.Text = "SampleLab"
		'
		'StopBtn
		'
		Me.StopBtn.Location = New System.Drawing.Point(147, 550)
		Me.StopBtn.Name = "StopBtn"
		Me.StopBtn.Size = New System.Drawing.Size(100, 50)
		Me.StopBtn.TabIndex = 18
		Me.StopBtn.Text = "Stop"
		Me.StopBtn.UseVisualStyleBackColor = True
		'
		'Chan0Lab
		'
		Me.Chan0Lab.AutoSize = True
		Me.Chan0Lab.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Chan0Lab.Location = New System.Drawing.Point(20, 82)
		Me.Chan0Lab.Name = "Chan0Lab"
		Me.Chan0Lab.Size = New System.Drawing.Size(94, 31)
		Me.Chan0Lab.TabIndex = 1
		Me.Chan0Lab.Text = "Chan0"
		'
		'Chan1Lab
		'
		Me.Chan1Lab.AutoSize = True
		Me.Chan1Lab.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Chan1Lab.Location = New System.Drawing.Point(20, 138)
		Me.Chan1Lab.Name = "Chan1Lab"
		Me.Chan1Lab.Size = New System.Drawing.Size(94, 31)
		Me.Chan1Lab.TabIndex = 3
		Me.Chan1Lab.Text = "Chan1"
		'
		'Chan2Lab
		'
		Me.Chan2Lab.AutoSize = True
		Me.Chan2Lab.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Chan2Lab.Location = New System.Drawing.Point(20, 194)
		Me.Chan2Lab.Name = "Chan2Lab"
		Me.Chan2Lab.Size = New System.Drawing.Size(94, 31)
		Me.Chan2Lab.TabIndex = 5
		Me.Chan2Lab.Text = "Chan2"
		'
		'Chan3Lab
		'
		Me.Chan3Lab.AutoSize = True
		Me.Chan3Lab.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Chan3Lab.Location = New System.Drawing.Point(20, 250)
		Me.Chan3Lab.Name = "Chan3Lab"
		Me.Chan3Lab.Size = New System.Drawing.Size(94, 31)
		Me.Chan3Lab.TabIndex = 7
		Me.Chan3Lab.Text = "Chan3"
		'
		'Chan4Lab
		'
		Me.Chan4Lab.AutoSize = True
		Me.Chan4Lab.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Chan4Lab.Location = New System.Drawing.Point(20, 306)
		Me.Chan4Lab.Name = "Chan4Lab"
		Me.Chan4Lab.Size = New System.Drawing.Size(94, 31)
		Me.Chan4Lab.TabIndex = 9
		Me.Chan4Lab.Text = "Chan4"
		'
		'Chan5Lab
		'
		Me.Chan5Lab.AutoSize = True
		Me.Chan5Lab.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Chan5Lab.Location = New System.Drawing.Point(20, 362)
		Me.Chan5Lab.Name = "Chan5Lab"
		Me.Chan5Lab.Size = New System.Drawing.Size(94, 31)
		Me.Chan5Lab.TabIndex = 11
		Me.Chan5Lab.Text = "Chan5"
		'
		'Chan6Lab
		'
		Me.Chan6Lab.AutoSize = True
		Me.Chan6Lab.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Chan6Lab.Location = New System.Drawing.Point(20, 418)
		Me.Chan6Lab.Name = "Chan6Lab"
		Me.Chan6Lab.Size = New System.Drawing.Size(94, 31)
		Me.Chan6Lab.TabIndex = 13
		Me.Chan6Lab.Text = "Chan6"
		'
		'Chan7Lab
		'
		Me.Chan7Lab.AutoSize = True
		Me.Chan7Lab.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Chan7Lab.Location = New System.Drawing.Point(20, 474)
		Me.Chan7Lab.Name = "Chan7Lab"
		Me.Chan7Lab.Size = New System.Drawing.Size(94, 31)
		Me.Chan7Lab.TabIndex = 15
		Me.Chan7Lab.Text = "Chan7"
		'
		'Data0Lab
		'
		Me.Data0Lab.AutoSize = True
		Me.Data0Lab.Font = New System.Drawing.Font("Microsoft Sans Serif", 30.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Data0Lab.Location = New System.Drawing.Point(140, 74)
		Me.Data0Lab.Name = "Data0Lab"
		Me.Data0Lab.Size = New System.Drawing.Size(218, 46)
		Me.Data0Lab.TabIndex = 2
		Me.Data0Lab.Text = "012345678"
		'
		'Data1Lab
		'
		Me.Data1Lab.AutoSize = True
		Me.Data1Lab.Font = New System.Drawing.Font("Microsoft Sans Serif", 30.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Data1Lab.Location = New System.Drawing.Point(140, 130)
		Me.Data1Lab.Name = "Data1Lab"
		Me.Data1Lab.Size = New System.Drawing.Size(218, 46)
		Me.Data1Lab.TabIndex = 4
		Me.Data1Lab.Text = "012345678"
		'
		'Data2Lab
		'
		Me.Data2Lab.AutoSize = True
		Me.Data2Lab.Font = New System.Drawing.Font("Microsoft Sans Serif", 30.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Data2Lab.Location = New System.Drawing.Point(140, 186)
		Me.Data2Lab.Name = "Data2Lab"
		Me.Data2Lab.Size = New System.Drawing.Size(218, 46)
		Me.Data2Lab.TabIndex = 6
		Me.Data2Lab.Text = "012345678"
		'
		'Data3Lab
		'
		Me.Data3Lab.AutoSize = True
		Me.Data3Lab.Font = New System.Drawing.Font("Microsoft Sans Serif", 30.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Data3Lab.Location = New System.Drawing.Point(140, 242)
		Me.Data3Lab.Name = "Data3Lab"
		Me.Data3Lab.Size = New System.Drawing.Size(218, 46)
		Me.Data3Lab.TabIndex = 8
		Me.Data3Lab.Text = "012345678"
		'
		'Data4Lab
		'
		Me.Data4Lab.AutoSize = True
		Me.Data4Lab.Font = New System.Drawing.Font("Microsoft Sans Serif", 30.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Data4Lab.Location = New System.Drawing.Point(140, 298)
		Me.Data4Lab.Name = "Data4Lab"
		Me.Data4Lab.Size = New System.Drawing.Size(218, 46)
		Me.Data4Lab.TabIndex = 10
		Me.Data4Lab.Text = "012345678"
		'
		'Data5Lab
		'
		Me.Data5Lab.AutoSize = True
		Me.Data5Lab.Font = New System.Drawing.Font("Microsoft Sans Serif", 30.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Data5Lab.Location = New System.Drawing.Point(140, 354)
		Me.Data5Lab.Name = "Data5Lab"
		Me.Data5Lab.Size = New System.Drawing.Size(218, 46)
		Me.Data5Lab.TabIndex = 12
		Me.Data5Lab.Text = "012345678"
		'
		'Data6Lab
		'
		Me.Data6Lab.AutoSize = True
		Me.Data6Lab.Font = New System.Drawing.Font("Microsoft Sans Serif", 30.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Data6Lab.Location = New System.Drawing.Point(140, 410)
		Me.Data6Lab.Name = "Data6Lab"
		Me.Data6Lab.Size = New System.Drawing.Size(218, 46)
		Me.Data6Lab.TabIndex = 14
		Me.Data6Lab.Text = "012345678"
		'
		'Data7Lab
		'
		Me.Data7Lab.AutoSize = True
		Me.Data7Lab.Font = New System.Drawing.Font("Microsoft Sans Serif", 30.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Data7Lab.Location = New System.Drawing.Point(140, 466)
		Me.Data7Lab.Name = "Data7Lab"
		Me.Data7Lab.Size = New System.Drawing.Size(218, 46)
		Me.Data7Lab.TabIndex = 16
		Me.Data7Lab.Text = "012345678"
		'
		'Timer1
		'
		Me.Timer1.Interval = 250
		'
		'VbDisplayForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(383, 621)
		Me.Controls.Add(Me.SampleLab)
		Me.Controls.Add(Me.Chan0Lab)
		Me.Controls.Add(Me.Chan1Lab)
		Me.Controls.Add(Me.Chan2Lab)
		Me.Controls.Add(Me.Chan3Lab)
		Me.Controls.Add(Me.Chan4Lab)
		Me.Controls.Add(Me.Chan5Lab)
		Me.Controls.Add(Me.Chan6Lab)
		Me.Controls.Add(Me.Chan7Lab)
		Me.Controls.Add(Me.Data0Lab)
		Me.Controls.Add(Me.Data1Lab)
		Me.Controls.Add(Me.Data2Lab)
		Me.Controls.Add(Me.Data3Lab)
		Me.Controls.Add(Me.Data4Lab)
		Me.Controls.Add(Me.Data5Lab)
		Me.Controls.Add(Me.Data6Lab)
		Me.Controls.Add(Me.Data7Lab)
		Me.Controls.Add(Me.StopBtn)
		Me.MinimizeBox = False
		Me.Name = "VbDisplayForm"
		Me.Text = "VbDisplay"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents SampleLab As System.Windows.Forms.Label
	Friend WithEvents Chan0Lab As System.Windows.Forms.Label
	Friend WithEvents Chan1Lab As System.Windows.Forms.Label
	Friend WithEvents Chan2Lab As System.Windows.Forms.Label
	Friend WithEvents Chan3Lab As System.Windows.Forms.Label
	Friend WithEvents Chan4Lab As System.Windows.Forms.Label
	Friend WithEvents Chan5Lab As System.Windows.Forms.Label
	Friend WithEvents Chan6Lab As System.Windows.Forms.Label
	Friend WithEvents Chan7Lab As System.Windows.Forms.Label
	Friend WithEvents Data0Lab As System.Windows.Forms.Label
	Friend WithEvents Data1Lab As System.Windows.Forms.Label
	Friend WithEvents Data2Lab As System.Windows.Forms.Label
	Friend WithEvents Data3Lab As System.Windows.Forms.Label
	Friend WithEvents Data4Lab As System.Windows.Forms.Label
	Friend WithEvents Data5Lab As System.Windows.Forms.Label
	Friend WithEvents Data6Lab As System.Windows.Forms.Label
	Friend WithEvents Data7Lab As System.Windows.Forms.Label
	Friend WithEvents StopBtn As System.Windows.Forms.Button
	Friend WithEvents Timer1 As System.Windows.Forms.Timer

End Class
