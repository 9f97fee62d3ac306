Partial Public Class ProblemHelp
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

    Friend WithEvents HelpText As System.Windows.Forms.TextBox
    Friend WithEvents CloseHelp As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.HelpText = New System.Windows.Forms.TextBox
        Me.CloseHelp = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'HelpText
        '
        Me.HelpText.BackColor = System.Drawing.Color.Honeydew
        Me.HelpText.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpText.ForeColor = System.Drawing.Color.Black
        Me.HelpText.Location = New System.Drawing.Point(8, 8)
        Me.HelpText.Multiline = True
        Me.HelpText.Name = "HelpText"
        Me.HelpText.ReadOnly = True
        Me.HelpText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.HelpText.Size = New System.Drawing.Size(464, 352)
        Me.HelpText.TabIndex = 0
        Me.HelpText.TabStop = False
        Me.HelpText.Text = "Solve each compound from its spectra." & vbCrLf & _
            "" & vbCrLf & _
            "Compound: the buttons A to E choose a compound of this problem. A solved compound's button turns pale green." & vbCrLf & _
            "" & vbCrLf & _
            "Spectra: 1H NMR, 13C NMR, Infrared and Mass Spec switch between the spectra this compound has. The molecular formula is shown at the top." & vbCrLf & _
            "" & vbCrLf & _
            "Zoom: drag a rectangle over the spectrum with the mouse; the part inside is shown enlarged at the top left." & vbCrLf & _
            "" & vbCrLf & _
            "Ruler: opens a ruler you can lay over the spectrum to measure the steps of the integration curve and compare the numbers of hydrogens." & vbCrLf & _
            "" & vbCrLf & _
            "Build the molecule on the canvas above with one tile for each signal, then press Check Structure." & vbCrLf & _
            "" & vbCrLf & _
            "Next Problem and Previous Problem move between problems, or type a problem number in the box."
        '
        'CloseHelp
        '
        Me.CloseHelp.BackColor = System.Drawing.Color.PeachPuff
        Me.CloseHelp.Location = New System.Drawing.Point(200, 368)
        Me.CloseHelp.Name = "CloseHelp"
        Me.CloseHelp.Size = New System.Drawing.Size(80, 32)
        Me.CloseHelp.TabIndex = 1
        Me.CloseHelp.Text = "Close"
        '
        'ProblemHelp
        '
        Me.BackColor = System.Drawing.Color.Honeydew
        Me.ClientSize = New System.Drawing.Size(480, 408)
        Me.Controls.Add(Me.CloseHelp)
        Me.Controls.Add(Me.HelpText)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "ProblemHelp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Location = New System.Drawing.Point(500, 300)
        Me.Text = "Practice Problems Help"
        Me.ResumeLayout(False)

    End Sub
End Class
