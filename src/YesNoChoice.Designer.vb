Partial Public Class YesNoChoice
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

    Friend WithEvents Message As System.Windows.Forms.Label
    Friend WithEvents Yes As System.Windows.Forms.Button
    Friend WithEvents No As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Message = New System.Windows.Forms.Label
        Me.Yes = New System.Windows.Forms.Button
        Me.No = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Message
        '
        Me.Message.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Message.Location = New System.Drawing.Point(16, 16)
        Me.Message.Name = "Message"
        Me.Message.Size = New System.Drawing.Size(360, 96)
        Me.Message.TabIndex = 0
        Me.Message.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Yes
        '
        Me.Yes.BackColor = System.Drawing.Color.LightGreen
        Me.Yes.Location = New System.Drawing.Point(104, 120)
        Me.Yes.Name = "Yes"
        Me.Yes.Size = New System.Drawing.Size(80, 32)
        Me.Yes.TabIndex = 1
        Me.Yes.Text = "Yes"
        '
        'No
        '
        Me.No.BackColor = System.Drawing.Color.Salmon
        Me.No.Location = New System.Drawing.Point(208, 120)
        Me.No.Name = "No"
        Me.No.Size = New System.Drawing.Size(80, 32)
        Me.No.TabIndex = 2
        Me.No.Text = "No"
        '
        'YesNoChoice
        '
        Me.BackColor = System.Drawing.Color.LemonChiffon
        Me.ClientSize = New System.Drawing.Size(392, 164)
        Me.Controls.Add(Me.No)
        Me.Controls.Add(Me.Yes)
        Me.Controls.Add(Me.Message)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "YesNoChoice"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "NMR Mosaic"
        Me.ResumeLayout(False)

    End Sub
End Class
