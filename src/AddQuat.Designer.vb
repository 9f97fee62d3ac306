Partial Public Class AddQuat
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

    Friend WithEvents SingleBonds As System.Windows.Forms.RadioButton
    Friend WithEvents Alkene As System.Windows.Forms.RadioButton
    Friend WithEvents AddPart As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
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
        Me.SingleBonds.Text = "C with four single bonds"
        '
        'Alkene
        '
        Me.Alkene.Location = New System.Drawing.Point(16, 48)
        Me.Alkene.Name = "Alkene"
        Me.Alkene.Size = New System.Drawing.Size(296, 24)
        Me.Alkene.TabIndex = 1
        Me.Alkene.Text = "Alkene =C< (double bond)"
        '
        'AddPart
        '
        Me.AddPart.BackColor = System.Drawing.Color.LightGreen
        Me.AddPart.Location = New System.Drawing.Point(64, 80)
        Me.AddPart.Name = "AddPart"
        Me.AddPart.Size = New System.Drawing.Size(80, 32)
        Me.AddPart.TabIndex = 2
        Me.AddPart.Text = "Add"
        '
        'Cancel
        '
        Me.Cancel.BackColor = System.Drawing.Color.Salmon
        Me.Cancel.Location = New System.Drawing.Point(184, 80)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(80, 32)
        Me.Cancel.TabIndex = 3
        Me.Cancel.Text = "Cancel"
        '
        'AddQuat
        '
        Me.AcceptButton = Me.AddPart
        Me.BackColor = System.Drawing.Color.Yellow
        Me.ClientSize = New System.Drawing.Size(328, 128)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.AddPart)
        Me.Controls.Add(Me.Alkene)
        Me.Controls.Add(Me.SingleBonds)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "AddQuat"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Quaternary Carbon"
        Me.ResumeLayout(False)

    End Sub
End Class
