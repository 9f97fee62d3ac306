Partial Public Class AddMethyl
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
    Friend WithEvents Neighbor1 As System.Windows.Forms.ComboBox
    Friend WithEvents AddPart As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Neighbor1 = New System.Windows.Forms.ComboBox
        Me.AddPart = New System.Windows.Forms.Button
        Me.Cancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(176, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Neighbor:"
        '
        'Neighbor1
        '
        Me.Neighbor1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Neighbor1.Items.AddRange(New Object() {"CH3", "CH2", "CH", "No hydrogen"})
        Me.Neighbor1.Location = New System.Drawing.Point(192, 16)
        Me.Neighbor1.Name = "Neighbor1"
        Me.Neighbor1.Size = New System.Drawing.Size(120, 24)
        Me.Neighbor1.TabIndex = 1
        '
        'AddPart
        '
        Me.AddPart.BackColor = System.Drawing.Color.LightGreen
        Me.AddPart.Location = New System.Drawing.Point(64, 64)
        Me.AddPart.Name = "AddPart"
        Me.AddPart.Size = New System.Drawing.Size(80, 32)
        Me.AddPart.TabIndex = 2
        Me.AddPart.Text = "Add"
        '
        'Cancel
        '
        Me.Cancel.BackColor = System.Drawing.Color.Salmon
        Me.Cancel.Location = New System.Drawing.Point(184, 64)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(80, 32)
        Me.Cancel.TabIndex = 3
        Me.Cancel.Text = "Cancel"
        '
        'AddMethyl
        '
        Me.AcceptButton = Me.AddPart
        Me.BackColor = System.Drawing.Color.LightGreen
        Me.ClientSize = New System.Drawing.Size(328, 112)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.AddPart)
        Me.Controls.Add(Me.Neighbor1)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "AddMethyl"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add Methyl"
        Me.ResumeLayout(False)

    End Sub
End Class
