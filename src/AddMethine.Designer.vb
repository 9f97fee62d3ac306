Partial Public Class AddMethine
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

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Neighbor1 As System.Windows.Forms.ComboBox
    Friend WithEvents Neighbor2 As System.Windows.Forms.ComboBox
    Friend WithEvents Neighbor3 As System.Windows.Forms.ComboBox
    Friend WithEvents Partner As System.Windows.Forms.ComboBox
    Friend WithEvents Other As System.Windows.Forms.ComboBox
    Friend WithEvents SingleBonds As System.Windows.Forms.RadioButton
    Friend WithEvents Alkene As System.Windows.Forms.RadioButton
    Friend WithEvents AddPart As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Neighbor1 = New System.Windows.Forms.ComboBox
        Me.Neighbor2 = New System.Windows.Forms.ComboBox
        Me.Neighbor3 = New System.Windows.Forms.ComboBox
        Me.Partner = New System.Windows.Forms.ComboBox
        Me.Other = New System.Windows.Forms.ComboBox
        Me.SingleBonds = New System.Windows.Forms.RadioButton
        Me.Alkene = New System.Windows.Forms.RadioButton
        Me.AddPart = New System.Windows.Forms.Button
        Me.Cancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'SingleBonds
        '
        Me.SingleBonds.Checked = True
        Me.SingleBonds.Location = New System.Drawing.Point(16, 16)
        Me.SingleBonds.Name = "SingleBonds"
        Me.SingleBonds.Size = New System.Drawing.Size(296, 24)
        Me.SingleBonds.TabIndex = 0
        Me.SingleBonds.Text = "CH with three neighbors"
        '
        'Alkene
        '
        Me.Alkene.Location = New System.Drawing.Point(16, 144)
        Me.Alkene.Name = "Alkene"
        Me.Alkene.Size = New System.Drawing.Size(296, 24)
        Me.Alkene.TabIndex = 1
        Me.Alkene.Text = "Alkene =CH-"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(40, 47)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Neighbor 1:"
        '
        'Neighbor1
        '
        Me.Neighbor1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Neighbor1.Items.AddRange(New Object() {"CH3", "CH2", "CH", "No hydrogen"})
        Me.Neighbor1.Location = New System.Drawing.Point(192, 44)
        Me.Neighbor1.Name = "Neighbor1"
        Me.Neighbor1.Size = New System.Drawing.Size(120, 24)
        Me.Neighbor1.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(40, 79)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(152, 20)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Neighbor 2:"
        '
        'Neighbor2
        '
        Me.Neighbor2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Neighbor2.Items.AddRange(New Object() {"CH3", "CH2", "CH", "No hydrogen"})
        Me.Neighbor2.Location = New System.Drawing.Point(192, 76)
        Me.Neighbor2.Name = "Neighbor2"
        Me.Neighbor2.Size = New System.Drawing.Size(120, 24)
        Me.Neighbor2.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(40, 111)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(152, 20)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Neighbor 3:"
        '
        'Neighbor3
        '
        Me.Neighbor3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Neighbor3.Items.AddRange(New Object() {"CH3", "CH2", "CH", "No hydrogen"})
        Me.Neighbor3.Location = New System.Drawing.Point(192, 108)
        Me.Neighbor3.Name = "Neighbor3"
        Me.Neighbor3.Size = New System.Drawing.Size(120, 24)
        Me.Neighbor3.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(40, 175)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(152, 20)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Double bond to:"
        '
        'Partner
        '
        Me.Partner.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Partner.Items.AddRange(New Object() {"=CH2", "=CH-", "=C<"})
        Me.Partner.Location = New System.Drawing.Point(192, 172)
        Me.Partner.Name = "Partner"
        Me.Partner.Size = New System.Drawing.Size(120, 24)
        Me.Partner.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(40, 207)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(152, 20)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Other neighbor:"
        '
        'Other
        '
        Me.Other.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Other.Items.AddRange(New Object() {"CH3", "CH2", "CH", "No hydrogen"})
        Me.Other.Location = New System.Drawing.Point(192, 204)
        Me.Other.Name = "Other"
        Me.Other.Size = New System.Drawing.Size(120, 24)
        Me.Other.TabIndex = 11
        '
        'AddPart
        '
        Me.AddPart.BackColor = System.Drawing.Color.LightGreen
        Me.AddPart.Location = New System.Drawing.Point(64, 240)
        Me.AddPart.Name = "AddPart"
        Me.AddPart.Size = New System.Drawing.Size(80, 32)
        Me.AddPart.TabIndex = 12
        Me.AddPart.Text = "Add"
        '
        'Cancel
        '
        Me.Cancel.BackColor = System.Drawing.Color.Salmon
        Me.Cancel.Location = New System.Drawing.Point(184, 240)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(80, 32)
        Me.Cancel.TabIndex = 13
        Me.Cancel.Text = "Cancel"
        '
        'AddMethine
        '
        Me.AcceptButton = Me.AddPart
        Me.BackColor = System.Drawing.Color.Salmon
        Me.ClientSize = New System.Drawing.Size(328, 288)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.AddPart)
        Me.Controls.Add(Me.Alkene)
        Me.Controls.Add(Me.SingleBonds)
        Me.Controls.Add(Me.Other)
        Me.Controls.Add(Me.Partner)
        Me.Controls.Add(Me.Neighbor3)
        Me.Controls.Add(Me.Neighbor2)
        Me.Controls.Add(Me.Neighbor1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "AddMethine"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add Methine"
        Me.ResumeLayout(False)

    End Sub
End Class
