Partial Public Class HelpWindow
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
        Me.HelpText.BackColor = System.Drawing.Color.LightYellow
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
        Me.HelpText.Text = "Build a molecule from tiles, one tile for each signal in the NMR spectrum." & vbCrLf & _
            "" & vbCrLf & _
            "Adding tiles: Add Methyl (CH3, green), Add Methylene (CH2, blue), Add Methine (CH, salmon), Quaternary Carbon and Add Functional Group (yellow) each open a window. Choose the neighbours the signal's splitting tells you about, or the group, and click Add. The new tile appears on the canvas." & vbCrLf & _
            "" & vbCrLf & _
            "Bonding: each side of a tile shows the neighbour it needs. Drag a tile with the left mouse button and drop it against another tile. Where both sides agree, the tiles snap together; tiles whose sides do not agree stay apart. A bonded group moves together when you drag it." & vbCrLf & _
            "" & vbCrLf & _
            "Pulling a tile free: hold Shift while dragging, or drag with the right mouse button, and the tile leaves its neighbours." & vbCrLf & _
            "" & vbCrLf & _
            "Changing a group: right-click a functional group tile to choose another group for it." & vbCrLf & _
            "" & vbCrLf & _
            "View Structure draws the molecule your tiles make. Clear empties the canvas. Play Sound turns the bond sounds on and off. Full Size restores the window size." & vbCrLf & _
            "" & vbCrLf & _
            "Practice Problems opens spectra to solve: build the molecule here and press Check Structure in the practice window."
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
        'HelpWindow
        '
        Me.BackColor = System.Drawing.Color.LightYellow
        Me.ClientSize = New System.Drawing.Size(480, 408)
        Me.Controls.Add(Me.CloseHelp)
        Me.Controls.Add(Me.HelpText)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "HelpWindow"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Location = New System.Drawing.Point(560, 120)
        Me.Text = "NMR Mosaic Help"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
End Class
