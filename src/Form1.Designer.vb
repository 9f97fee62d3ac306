Imports Microsoft.Win32

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
        'Save parameters and settings
        Dim rkey As RegistryKey
        On Error Resume Next
        rkey = Registry.LocalMachine.OpenSubKey("Software\ONSNPTBJD", True)
        If PlaySound.Checked Then rkey.SetValue("Sound", "True") Else rkey.SetValue("Sound", "False")
        rkey.Close()

    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents AddMethyl As System.Windows.Forms.Button
    Friend WithEvents AddMethylene As System.Windows.Forms.Button
    Friend WithEvents AddMethine As System.Windows.Forms.Button
    Friend WithEvents AddFunctGrp As System.Windows.Forms.Button
    Friend WithEvents Quat As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents View_Structure As System.Windows.Forms.Button
    Friend WithEvents PlaySound As System.Windows.Forms.CheckBox
    Friend WithEvents GetStructureCode As System.Windows.Forms.Button
    Friend WithEvents PracticeProblems As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form1))
        Me.AddMethyl = New System.Windows.Forms.Button
        Me.AddMethylene = New System.Windows.Forms.Button
        Me.AddMethine = New System.Windows.Forms.Button
        Me.AddFunctGrp = New System.Windows.Forms.Button
        Me.Quat = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.View_Structure = New System.Windows.Forms.Button
        Me.PlaySound = New System.Windows.Forms.CheckBox
        Me.GetStructureCode = New System.Windows.Forms.Button
        Me.PracticeProblems = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Button4 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'AddMethyl
        '
        Me.AddMethyl.BackColor = System.Drawing.Color.LightGreen
        Me.AddMethyl.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AddMethyl.Location = New System.Drawing.Point(16, 16)
        Me.AddMethyl.Name = "AddMethyl"
        Me.AddMethyl.Size = New System.Drawing.Size(104, 48)
        Me.AddMethyl.TabIndex = 0
        Me.AddMethyl.Text = "Add Methyl"
        '
        'AddMethylene
        '
        Me.AddMethylene.BackColor = System.Drawing.Color.DeepSkyBlue
        Me.AddMethylene.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AddMethylene.Location = New System.Drawing.Point(128, 16)
        Me.AddMethylene.Name = "AddMethylene"
        Me.AddMethylene.Size = New System.Drawing.Size(104, 48)
        Me.AddMethylene.TabIndex = 1
        Me.AddMethylene.Text = "Add Methylene"
        '
        'AddMethine
        '
        Me.AddMethine.BackColor = System.Drawing.Color.Salmon
        Me.AddMethine.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AddMethine.Location = New System.Drawing.Point(240, 16)
        Me.AddMethine.Name = "AddMethine"
        Me.AddMethine.Size = New System.Drawing.Size(104, 48)
        Me.AddMethine.TabIndex = 2
        Me.AddMethine.Text = "Add Methine"
        '
        'AddFunctGrp
        '
        Me.AddFunctGrp.BackColor = System.Drawing.Color.Yellow
        Me.AddFunctGrp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AddFunctGrp.Location = New System.Drawing.Point(464, 16)
        Me.AddFunctGrp.Name = "AddFunctGrp"
        Me.AddFunctGrp.Size = New System.Drawing.Size(104, 48)
        Me.AddFunctGrp.TabIndex = 3
        Me.AddFunctGrp.Text = "Add Functional Group"
        '
        'Quat
        '
        Me.Quat.BackColor = System.Drawing.Color.Yellow
        Me.Quat.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Quat.Location = New System.Drawing.Point(352, 16)
        Me.Quat.Name = "Quat"
        Me.Quat.Size = New System.Drawing.Size(104, 48)
        Me.Quat.TabIndex = 4
        Me.Quat.Text = "Quaternary Carbon"
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.PeachPuff
        Me.Button1.Location = New System.Drawing.Point(656, 16)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(56, 40)
        Me.Button1.TabIndex = 5
        Me.Button1.Text = "Help"
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.Red
        Me.Button2.Location = New System.Drawing.Point(908, 15)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(49, 26)
        Me.Button2.TabIndex = 6
        Me.Button2.Text = "EXIT"
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.Orange
        Me.Button3.Location = New System.Drawing.Point(720, 16)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(56, 40)
        Me.Button3.TabIndex = 7
        Me.Button3.Text = "Clear"
        '
        'View_Structure
        '
        Me.View_Structure.BackColor = System.Drawing.Color.Turquoise
        Me.View_Structure.Location = New System.Drawing.Point(576, 16)
        Me.View_Structure.Name = "View_Structure"
        Me.View_Structure.Size = New System.Drawing.Size(72, 40)
        Me.View_Structure.TabIndex = 8
        Me.View_Structure.Text = "View Structure"
        '
        'PlaySound
        '
        Me.PlaySound.BackColor = System.Drawing.Color.Blue
        Me.PlaySound.Checked = True
        Me.PlaySound.CheckState = System.Windows.Forms.CheckState.Checked
        Me.PlaySound.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PlaySound.ForeColor = System.Drawing.Color.Snow
        Me.PlaySound.Location = New System.Drawing.Point(783, 21)
        Me.PlaySound.Name = "PlaySound"
        Me.PlaySound.Size = New System.Drawing.Size(115, 23)
        Me.PlaySound.TabIndex = 9
        Me.PlaySound.Text = "Play Sound"
        '
        'GetStructureCode
        '
        Me.GetStructureCode.BackColor = System.Drawing.Color.DodgerBlue
        Me.GetStructureCode.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GetStructureCode.ForeColor = System.Drawing.Color.Snow
        Me.GetStructureCode.Location = New System.Drawing.Point(884, 106)
        Me.GetStructureCode.Name = "GetStructureCode"
        Me.GetStructureCode.Size = New System.Drawing.Size(72, 44)
        Me.GetStructureCode.TabIndex = 10
        Me.GetStructureCode.Text = "Check Structure"
        '
        'PracticeProblems
        '
        Me.PracticeProblems.BackColor = System.Drawing.Color.DeepPink
        Me.PracticeProblems.ForeColor = System.Drawing.Color.Black
        Me.PracticeProblems.Location = New System.Drawing.Point(787, 53)
        Me.PracticeProblems.Name = "PracticeProblems"
        Me.PracticeProblems.Size = New System.Drawing.Size(85, 41)
        Me.PracticeProblems.TabIndex = 11
        Me.PracticeProblems.Text = "Practice Problems"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(18, 68)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(763, 22)
        Me.TextBox1.TabIndex = 12
        Me.TextBox1.Text = "TextBox1"
        Me.TextBox1.Visible = False
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Button4.Location = New System.Drawing.Point(883, 56)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(70, 32)
        Me.Button4.TabIndex = 13
        Me.Button4.Text = "Full Size"
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 15)
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(960, 586)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.PracticeProblems)
        Me.Controls.Add(Me.GetStructureCode)
        Me.Controls.Add(Me.PlaySound)
        Me.Controls.Add(Me.View_Structure)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Quat)
        Me.Controls.Add(Me.AddFunctGrp)
        Me.Controls.Add(Me.AddMethine)
        Me.Controls.Add(Me.AddMethylene)
        Me.Controls.Add(Me.AddMethyl)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "NMR Mosaic"
        Me.ResumeLayout(False)

    End Sub
End Class
