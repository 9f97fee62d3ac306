Partial Class Problems
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents HNMR As System.Windows.Forms.Button
    Friend WithEvents CNMR As System.Windows.Forms.Button
    Friend WithEvents IR As System.Windows.Forms.Button
    Friend WithEvents CheckIt As System.Windows.Forms.Button
    Friend WithEvents NextProb As System.Windows.Forms.Button
    Friend WithEvents A As System.Windows.Forms.Button
    Friend WithEvents B As System.Windows.Forms.Button
    Friend WithEvents C As System.Windows.Forms.Button
    Friend WithEvents D As System.Windows.Forms.Button
    Friend WithEvents E As System.Windows.Forms.Button
    Friend WithEvents MassSpec As System.Windows.Forms.Button
    Friend WithEvents Compound As System.Windows.Forms.Label
    Friend WithEvents SpecName As System.Windows.Forms.Label
    Friend WithEvents ProbNum As System.Windows.Forms.Label
    Friend WithEvents MolForm As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tProbNum As System.Windows.Forms.TextBox
    Friend WithEvents Help2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Problems))
        Me.HNMR = New System.Windows.Forms.Button()
        Me.CNMR = New System.Windows.Forms.Button()
        Me.IR = New System.Windows.Forms.Button()
        Me.CheckIt = New System.Windows.Forms.Button()
        Me.NextProb = New System.Windows.Forms.Button()
        Me.A = New System.Windows.Forms.Button()
        Me.B = New System.Windows.Forms.Button()
        Me.C = New System.Windows.Forms.Button()
        Me.D = New System.Windows.Forms.Button()
        Me.E = New System.Windows.Forms.Button()
        Me.MassSpec = New System.Windows.Forms.Button()
        Me.Compound = New System.Windows.Forms.Label()
        Me.SpecName = New System.Windows.Forms.Label()
        Me.ProbNum = New System.Windows.Forms.Label()
        Me.MolForm = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tProbNum = New System.Windows.Forms.TextBox()
        Me.Help2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'HNMR
        '
        Me.HNMR.BackColor = System.Drawing.Color.Lime
        Me.HNMR.Location = New System.Drawing.Point(288, 32)
        Me.HNMR.Name = "HNMR"
        Me.HNMR.Size = New System.Drawing.Size(64, 40)
        Me.HNMR.TabIndex = 0
        Me.HNMR.Text = "1H NMR"
        '
        'CNMR
        '
        Me.CNMR.BackColor = System.Drawing.Color.Orange
        Me.CNMR.Location = New System.Drawing.Point(360, 32)
        Me.CNMR.Name = "CNMR"
        Me.CNMR.Size = New System.Drawing.Size(64, 40)
        Me.CNMR.TabIndex = 1
        Me.CNMR.Text = "13C NMR"
        '
        'IR
        '
        Me.IR.BackColor = System.Drawing.Color.DeepSkyBlue
        Me.IR.Location = New System.Drawing.Point(288, 80)
        Me.IR.Name = "IR"
        Me.IR.Size = New System.Drawing.Size(64, 40)
        Me.IR.TabIndex = 2
        Me.IR.Text = "Infrared"
        '
        'CheckIt
        '
        Me.CheckIt.BackColor = System.Drawing.Color.Gold
        Me.CheckIt.ForeColor = System.Drawing.Color.Black
        Me.CheckIt.Location = New System.Drawing.Point(896, 104)
        Me.CheckIt.Name = "CheckIt"
        Me.CheckIt.Size = New System.Drawing.Size(80, 40)
        Me.CheckIt.TabIndex = 3
        Me.CheckIt.Text = "Check Structure"
        '
        'NextProb
        '
        Me.NextProb.BackColor = System.Drawing.Color.Red
        Me.NextProb.ForeColor = System.Drawing.Color.Black
        Me.NextProb.Location = New System.Drawing.Point(904, 4)
        Me.NextProb.Name = "NextProb"
        Me.NextProb.Size = New System.Drawing.Size(72, 32)
        Me.NextProb.TabIndex = 4
        Me.NextProb.Text = "Next Problem"
        '
        'A
        '
        Me.A.BackColor = System.Drawing.Color.Yellow
        Me.A.ForeColor = System.Drawing.SystemColors.ControlText
        Me.A.Location = New System.Drawing.Point(704, 8)
        Me.A.Name = "A"
        Me.A.Size = New System.Drawing.Size(24, 24)
        Me.A.TabIndex = 6
        Me.A.Text = "A"
        '
        'B
        '
        Me.B.BackColor = System.Drawing.Color.Yellow
        Me.B.Location = New System.Drawing.Point(744, 8)
        Me.B.Name = "B"
        Me.B.Size = New System.Drawing.Size(24, 24)
        Me.B.TabIndex = 7
        Me.B.Text = "B"
        '
        'C
        '
        Me.C.BackColor = System.Drawing.Color.Yellow
        Me.C.Location = New System.Drawing.Point(784, 8)
        Me.C.Name = "C"
        Me.C.Size = New System.Drawing.Size(24, 24)
        Me.C.TabIndex = 8
        Me.C.Text = "C"
        '
        'D
        '
        Me.D.BackColor = System.Drawing.Color.Yellow
        Me.D.Location = New System.Drawing.Point(824, 8)
        Me.D.Name = "D"
        Me.D.Size = New System.Drawing.Size(24, 24)
        Me.D.TabIndex = 9
        Me.D.Text = "D"
        '
        'E
        '
        Me.E.BackColor = System.Drawing.Color.Yellow
        Me.E.Location = New System.Drawing.Point(864, 8)
        Me.E.Name = "E"
        Me.E.Size = New System.Drawing.Size(24, 24)
        Me.E.TabIndex = 10
        Me.E.Text = "E"
        '
        'MassSpec
        '
        Me.MassSpec.BackColor = System.Drawing.Color.Violet
        Me.MassSpec.Location = New System.Drawing.Point(360, 80)
        Me.MassSpec.Name = "MassSpec"
        Me.MassSpec.Size = New System.Drawing.Size(64, 40)
        Me.MassSpec.TabIndex = 11
        Me.MassSpec.Text = "Mass Spec"
        '
        'Compound
        '
        Me.Compound.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Compound.Location = New System.Drawing.Point(608, 8)
        Me.Compound.Name = "Compound"
        Me.Compound.Size = New System.Drawing.Size(104, 24)
        Me.Compound.TabIndex = 12
        Me.Compound.Text = "Compound:"
        Me.Compound.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SpecName
        '
        Me.SpecName.Location = New System.Drawing.Point(288, 128)
        Me.SpecName.Name = "SpecName"
        Me.SpecName.Size = New System.Drawing.Size(144, 16)
        Me.SpecName.TabIndex = 13
        '
        'ProbNum
        '
        Me.ProbNum.Location = New System.Drawing.Point(888, 76)
        Me.ProbNum.Name = "ProbNum"
        Me.ProbNum.Size = New System.Drawing.Size(56, 24)
        Me.ProbNum.TabIndex = 14
        Me.ProbNum.Text = "Problem"
        Me.ProbNum.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MolForm
        '
        Me.MolForm.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MolForm.Location = New System.Drawing.Point(408, 8)
        Me.MolForm.Name = "MolForm"
        Me.MolForm.Size = New System.Drawing.Size(152, 16)
        Me.MolForm.TabIndex = 15
        Me.MolForm.Text = "Unknown"
        Me.MolForm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(288, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 16)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Mol. Formula: "
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tProbNum
        '
        Me.tProbNum.Location = New System.Drawing.Point(944, 76)
        Me.tProbNum.Name = "tProbNum"
        Me.tProbNum.Size = New System.Drawing.Size(32, 21)
        Me.tProbNum.TabIndex = 17
        Me.tProbNum.Text = "1"
        '
        'Help2
        '
        Me.Help2.BackColor = System.Drawing.Color.Aqua
        Me.Help2.Location = New System.Drawing.Point(552, 8)
        Me.Help2.Name = "Help2"
        Me.Help2.Size = New System.Drawing.Size(40, 24)
        Me.Help2.TabIndex = 18
        Me.Help2.Text = "Help"
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Button1.Location = New System.Drawing.Point(840, 120)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(48, 24)
        Me.Button1.TabIndex = 19
        Me.Button1.Text = "Ruler"
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.Blue
        Me.Button2.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Button2.Location = New System.Drawing.Point(904, 40)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(72, 32)
        Me.Button2.TabIndex = 20
        Me.Button2.Text = "Previous Problem"
        '
        'Problems
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(992, 554)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Help2)
        Me.Controls.Add(Me.tProbNum)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MolForm)
        Me.Controls.Add(Me.ProbNum)
        Me.Controls.Add(Me.SpecName)
        Me.Controls.Add(Me.MassSpec)
        Me.Controls.Add(Me.E)
        Me.Controls.Add(Me.D)
        Me.Controls.Add(Me.C)
        Me.Controls.Add(Me.B)
        Me.Controls.Add(Me.A)
        Me.Controls.Add(Me.NextProb)
        Me.Controls.Add(Me.CheckIt)
        Me.Controls.Add(Me.IR)
        Me.Controls.Add(Me.CNMR)
        Me.Controls.Add(Me.HNMR)
        Me.Controls.Add(Me.Compound)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Problems"
        Me.Text = "NMR Mosaic Practice Problems"
        Me.ResumeLayout(False)

    End Sub

End Class
