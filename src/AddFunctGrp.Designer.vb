Partial Public Class AddFunctGrp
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

    Friend WithEvents GroupList As System.Windows.Forms.ListBox
    Friend WithEvents AddPart As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupList = New System.Windows.Forms.ListBox
        Me.AddPart = New System.Windows.Forms.Button
        Me.Cancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'GroupList
        '
        Me.GroupList.Location = New System.Drawing.Point(16, 16)
        Me.GroupList.Name = "GroupList"
        Me.GroupList.Size = New System.Drawing.Size(232, 260)
        Me.GroupList.TabIndex = 0
        '
        'AddPart
        '
        Me.AddPart.BackColor = System.Drawing.Color.LightGreen
        Me.AddPart.Location = New System.Drawing.Point(40, 288)
        Me.AddPart.Name = "AddPart"
        Me.AddPart.Size = New System.Drawing.Size(80, 32)
        Me.AddPart.TabIndex = 1
        Me.AddPart.Text = "Add"
        '
        'Cancel
        '
        Me.Cancel.BackColor = System.Drawing.Color.Salmon
        Me.Cancel.Location = New System.Drawing.Point(144, 288)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(80, 32)
        Me.Cancel.TabIndex = 2
        Me.Cancel.Text = "Cancel"
        '
        'AddFunctGrp
        '
        Me.AcceptButton = Me.AddPart
        Me.BackColor = System.Drawing.Color.Yellow
        Me.ClientSize = New System.Drawing.Size(264, 336)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.AddPart)
        Me.Controls.Add(Me.GroupList)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "AddFunctGrp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add Functional Group"
        Me.ResumeLayout(False)

    End Sub
End Class
