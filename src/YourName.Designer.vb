Partial Public Class YourName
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
    Friend WithEvents NameBox As System.Windows.Forms.TextBox
    Friend WithEvents OK As System.Windows.Forms.Button
    Friend WithEvents NoSave As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.NameBox = New System.Windows.Forms.TextBox
        Me.OK = New System.Windows.Forms.Button
        Me.NoSave = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(360, 40)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Enter your name to save the problems you solve."
        '
        'NameBox
        '
        Me.NameBox.Location = New System.Drawing.Point(64, 64)
        Me.NameBox.Name = "NameBox"
        Me.NameBox.Size = New System.Drawing.Size(264, 22)
        Me.NameBox.TabIndex = 1
        '
        'OK
        '
        Me.OK.BackColor = System.Drawing.Color.LightGreen
        Me.OK.Location = New System.Drawing.Point(64, 104)
        Me.OK.Name = "OK"
        Me.OK.Size = New System.Drawing.Size(104, 40)
        Me.OK.TabIndex = 2
        Me.OK.Text = "OK"
        '
        'NoSave
        '
        Me.NoSave.BackColor = System.Drawing.Color.Orange
        Me.NoSave.Location = New System.Drawing.Point(224, 104)
        Me.NoSave.Name = "NoSave"
        Me.NoSave.Size = New System.Drawing.Size(104, 40)
        Me.NoSave.TabIndex = 3
        Me.NoSave.Text = "Continue without saving"
        '
        'YourName
        '
        Me.AcceptButton = Me.OK
        Me.BackColor = System.Drawing.Color.LemonChiffon
        Me.ClientSize = New System.Drawing.Size(392, 160)
        Me.Controls.Add(Me.NoSave)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.NameBox)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "YourName"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Your Name"
        Me.ResumeLayout(False)

    End Sub
End Class
