' Draws a molecule assembled from the MosaicPart array on this form. Each part has a Center, an
' Angle, a Name, a Shape and Side values. The Paint handler first scans every center to size the
' form and choose an offset. It then draws each part in three steps: bonds under a rotation by the
' part's Angle, then upright atom labels placed with cosine and sine, then, for Shape 3, a hexagon
' with an inner circle. Coordinates are drawn at half scale, and DefInstance hands out one shared
' form that Paint resizes and recolors.
Option Strict Off
Option Explicit On
Public Class ViewStructure
    Dim StartX, StartY As Integer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Sets the shared ViewStructureActive flag once the designer controls exist; nothing in
        ' this class clears it again.
        ViewStructureActive = True
    End Sub

#Region "Upgrade Support "
    ''' <summary>
    ''' The single shared form behind DefInstance; it is rebuilt whenever it is found Nothing or
    ''' disposed, so a closed form is never handed out.
    ''' </summary>
    Private Shared FormDefInstance As ViewStructure
    ''' <summary>
    ''' True only while DefInstance is running the constructor for a new form, and cleared as soon
    ''' as that call returns.
    ''' </summary>
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As ViewStructure
        Get
            ' A disposed form cannot be shown again, so a new one is built in that case as well as
            ' on first use.
            If FormDefInstance Is Nothing OrElse FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                FormDefInstance = New ViewStructure()
                m_InitializingDefInstance = False
            End If
            ' Assigning to the property name sets the value the Get returns.
            DefInstance = FormDefInstance
        End Get
        Set(ByVal Value As ViewStructure)
            FormDefInstance = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Runs on every repaint and rebuilds the whole picture from MosaicPart and NumParts. It keeps
    ''' no drawing state between calls apart from the size and color it writes to the shared form.
    ''' </summary>
    Private Sub ViewStructure_Paint(ByVal sender As Object, ByVal f As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' Shared by every label in the repaint; its flags are set to 0 before each part, so each
        ' string uses default formatting.
        Dim rOpts As New System.Drawing.StringFormat
        Dim VecAng As Double
        Dim BoldFont As System.Drawing.Font
        Dim OHbrush As System.Drawing.SolidBrush
        Dim i As Integer
        Dim MinX, MinY As Integer
        Dim MatX, MatY As Integer
        Dim FormWidth, FormHeight, TextX, TextY As Integer
        ' The font and brush are made once per repaint and reused for every atom letter.
        BoldFont = New System.Drawing.Font("Arial", 12, FontStyle.Bold)

        'Initialize the brush for the atom labels...
        OHbrush = New SolidBrush(System.Drawing.Color.Black)

        ' During the scan these hold the largest center coordinates; later the same variables
        ' become each part's drawing position.
        MatX = 0
        MatY = 0
        'Determine the extents of the molecule
        MinX = 9999
        MinY = 9999
        ' NumParts is used as the last index, not as a count, because the loop includes it.
        ' Centers of 0 or less never lower the minimum, and the maxima start at 0, so such entries
        ' leave the extents alone. If no center is positive, MinX and MinY stay at 9999.
        For i = 0 To NumParts
            If MosaicPart(i).Center(1) < MinX And MosaicPart(i).Center(1) > 0 Then
                MinX = MosaicPart(i).Center(1)
            End If
            If MosaicPart(i).Center(2) < MinY And MosaicPart(i).Center(2) > 0 Then
                MinY = MosaicPart(i).Center(2)
            End If
            If MosaicPart(i).Center(1) > MatX Then
                MatX = MosaicPart(i).Center(1)
            End If
            If MosaicPart(i).Center(2) > MatY Then
                MatY = MosaicPart(i).Center(2)
            End If
        Next i
        ' Parts are drawn at half scale, so the form gets half the span plus a 150 pixel margin.
        ' Example: X centers from 100 to 500 give (500 - 100) / 2 + 150 = 350. The Double result
        ' is rounded into an Integer, with halves going to the even neighbor. With no positive
        ' center the span is negative, and the floors below take over.
        FormWidth = (MatX - MinX) / 2 + 150
        FormHeight = (MatY - MinY) / 2 + 150
        ' From here on MinX and MinY are offsets, not extents. Subtracting them puts the leftmost
        ' center 50 pixels in and the topmost 70 pixels down. Example: a smallest Y of 200 gives
        ' MinY = 200 / 2 - 70 = 30, and that part is drawn at 100 - 30 = 70.
        MinX = MinX / 2 - 50
        MinY = MinY / 2 - 70
        ' Floors of 250 by 125 pixels keep a single part or a flat molecule from getting a tiny
        ' window.
        If FormWidth < 250 Then
            FormWidth = 250
        End If
        If FormHeight < 125 Then
            FormHeight = 125
        End If
        ' Resize this form so that the molecule fits.
        FormDefInstance.Width = FormWidth
        ' Size and color go to the shared instance through FormDefInstance. That instance is read
        ' without a check, so it must exist before this form paints.
        FormDefInstance.Height = FormHeight

        'fill the background in light yellow
        FormDefInstance.BackColor = System.Drawing.Color.LemonChiffon

        ' Draw the parts
        For i = 0 To NumParts
            ' Three new matrices per part: the first turns the bonds, the second leaves the labels
            ' upright, and the third turns the ring.
            Dim translateMatrix As New Drawing2D.Matrix
            Dim rotateMatrix As New Drawing2D.Matrix
            Dim transformMatrix As New Drawing2D.Matrix
            ' Half-scale center minus the offset computed above. TextX and TextY sit 8 pixels up
            ' and left of it, so a single bold letter drawn there lands roughly on the center.
            MatX = MosaicPart(i).Center(1) / 2 - MinX
            MatY = MosaicPart(i).Center(2) / 2 - MinY
            TextX = MosaicPart(i).Center(1) / 2 - 8 - MinX
            TextY = MosaicPart(i).Center(2) / 2 - 8 - MinY

            ' RotateAt takes degrees and turns about the part's own center. Every bond below is
            ' therefore written as if the part faced angle 0, and it comes out turned by Angle.
            ' Assigning Transform replaces whatever the previous part left.
            translateMatrix.RotateAt(MosaicPart(i).Angle, New PointF(MatX, MatY), Drawing2D.MatrixOrder.Append)
            f.Graphics.Transform = translateMatrix


            rOpts.FormatFlags = 0

            If MosaicPart(i).Name = "Methyl" Then
                ' Every bond starts 8 pixels out to clear the atom letter. Here the bond toward
                ' angle 0 runs to x + 20. The other three are 4-pixel stubs that stop short of the
                ' H labels drawn 20 pixels out.
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 8, MatY, MatX + 8 + 12, MatY)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX - 8, MatY, MatX - 8 - 4, MatY)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX, MatY + 8, MatX, MatY + 12)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX, MatY - 8, MatX, MatY - 12)
            ElseIf MosaicPart(i).Name = "Methylene" Then
                ' Like Methyl, but the left bond is full length, so stubs remain only above and
                ' below for the two H labels.
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 8, MatY, MatX + 8 + 12, MatY)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX - 8, MatY, MatX - 8 - 12, MatY)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX, MatY + 8, MatX, MatY + 12)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX, MatY - 8, MatX, MatY - 12)
            ElseIf MosaicPart(i).Name = "Methine" Then
                ' Only the lower bond is a stub here; the upper one runs out to 20 like the side
                ' bonds, leaving one H below.
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 8, MatY, MatX + 8 + 12, MatY)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX - 8, MatY, MatX - 8 - 12, MatY)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX, MatY + 8, MatX, MatY + 12)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX, MatY - 8, MatX, MatY - 20)
            ElseIf MosaicPart(i).Name = "C4" Then
                ' All four bonds are full length, and the label branch below draws only the C.
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 8, MatY, MatX + 8 + 12, MatY)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX - 8, MatY, MatX - 8 - 12, MatY)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX, MatY + 8, MatX, MatY + 20)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX, MatY - 8, MatX, MatY - 20)
            ElseIf MosaicPart(i).Name = "Alcohol" Then
                ' The single-atom parts here and in the next three branches draw only the bond
                ' toward angle 0.
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 8, MatY, MatX + 8 + 12, MatY)
            ElseIf MosaicPart(i).Name = "Chloride" Then
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 8, MatY, MatX + 8 + 12, MatY)
            ElseIf MosaicPart(i).Name = "Bromide" Then
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 8, MatY, MatX + 8 + 12, MatY)
            ElseIf MosaicPart(i).Name = "Iodide" Then
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 8, MatY, MatX + 8 + 12, MatY)
            ElseIf MosaicPart(i).Name = "Amine4" Then
                ' Same four full bonds as C4; only the letter drawn later differs.
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 8, MatY, MatX + 8 + 12, MatY)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX - 8, MatY, MatX - 8 - 12, MatY)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX, MatY + 8, MatX, MatY + 20)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX, MatY - 8, MatX, MatY - 20)
            ElseIf MosaicPart(i).Name = "NH" Then
                ' The two left bonds leave 7 pixels above and below the center and slant outward.
                ' The lower one is long, ending near (x - 10, y + 17). The upper one is a short
                ' stub toward the H label at 240 degrees.
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 8, MatY, MatX + 8 + 12, MatY)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX - 8 + 4, MatY + 7, MatX - 8 - 2, MatY + 7 + 10)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX - 8 + 4, MatY - 7, MatX - 8 + 2, MatY - 7 - 3)
            ElseIf MosaicPart(i).Name = "N" Then
                ' Both slanted bonds are long, and no H is drawn.
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 8, MatY, MatX + 8 + 12, MatY)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX - 8 + 4, MatY + 7, MatX - 8 - 2, MatY + 7 + 10)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX - 8 + 4, MatY - 7, MatX - 8 - 2, MatY - 7 - 10)
            ElseIf MosaicPart(i).Name = "NH2" Then
                ' Both slanted bonds are stubs, matching the H labels at 120 and 240 degrees.
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 8, MatY, MatX + 8 + 12, MatY)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX - 8 + 4, MatY + 7, MatX - 8 + 2, MatY + 7 + 3)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX - 8 + 4, MatY - 7, MatX - 8 + 2, MatY - 7 - 3)
            ElseIf MosaicPart(i).Name = "Ketone" Then
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 8, MatY, MatX + 8 + 12, MatY)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX - 8, MatY, MatX - 8 - 12, MatY)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 2, MatY - 8, MatX + 2, MatY - 8 - 9)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX - 2, MatY - 8, MatX - 2, MatY - 8 - 9)
            ElseIf MosaicPart(i).Name = "Ester" Then
                ' The atoms are spread along the axis, with C at +9 and O at -9. The right bond
                ' starts at 14 to clear that C, the line from 4 to -4 joins C to O, and the bond
                ' from -12 leaves the O. The pair at x + 7 and x + 10 is the double bond up to the
                ' second O.
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 14, MatY, MatX + 14 + 6, MatY)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 4, MatY, MatX + 4 - 8, MatY)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX - 12, MatY, MatX - 12 - 8, MatY)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 7, MatY - 8, MatX + 7, MatY - 8 - 9)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 10, MatY - 8, MatX + 10, MatY - 8 - 9)
            ElseIf MosaicPart(i).Name = "Ether" Then
                ' Two full single bonds, left and right, around the O.
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 8, MatY, MatX + 8 + 12, MatY)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX - 8, MatY, MatX - 8 - 12, MatY)
            ElseIf MosaicPart(i).Name = "Aldehyde" Then
                ' Aldehyde and Acid reuse the Ester layout without the bond leaving the left-hand
                ' atom.
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 14, MatY, MatX + 14 + 6, MatY)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 4, MatY, MatX + 4 - 8, MatY)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 7, MatY - 8, MatX + 7, MatY - 8 - 9)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 10, MatY - 8, MatX + 10, MatY - 8 - 9)
            ElseIf MosaicPart(i).Name = "Acid" Then
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 14, MatY, MatX + 14 + 6, MatY)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 4, MatY, MatX + 4 - 8, MatY)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 7, MatY - 8, MatX + 7, MatY - 8 - 9)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 10, MatY - 8, MatX + 10, MatY - 8 - 9)

            ElseIf MosaicPart(i).Name = "Alkene" Then
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 8, MatY + 2, MatX + 8 + 12, MatY + 2)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 8, MatY - 2, MatX + 8 + 12, MatY - 2)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX - 8 + 4, MatY + 7, MatX - 8 - 2, MatY + 7 + 10)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX - 8 + 4, MatY - 7, MatX - 8 - 2, MatY - 7 - 10)
            ElseIf MosaicPart(i).Name = "AlkeneH" Then
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 8, MatY + 2, MatX + 8 + 12, MatY + 2)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 8, MatY - 2, MatX + 8 + 12, MatY - 2)
                ' Side(1) chooses which slanted bond is long. A value of 1 makes the lower bond
                ' long and the upper a stub, with H at 240 degrees. Any other value reverses this,
                ' with H at 120 degrees. The label branch below makes the same test, so the two
                ' must change together.
                If MosaicPart(i).Side(1) = 1 Then
                    f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX - 8 + 4, MatY + 7, MatX - 8 - 2, MatY + 7 + 10)
                    f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX - 8 + 4, MatY - 7, MatX - 8 + 2, MatY - 7 - 3)
                Else
                    f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX - 8 + 4, MatY + 7, MatX - 8 + 2, MatY + 7 + 3)
                    f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX - 8 + 4, MatY - 7, MatX - 8 - 2, MatY - 7 - 10)
                End If
            ElseIf MosaicPart(i).Name = "AlkeneH2" Then
                ' Both slanted bonds are stubs, one for each H label.
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 8, MatY + 2, MatX + 8 + 12, MatY + 2)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 8, MatY - 2, MatX + 8 + 12, MatY - 2)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX - 8 + 4, MatY + 7, MatX - 8 + 2, MatY + 7 + 3)
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX - 8 + 4, MatY - 7, MatX - 8 + 2, MatY - 7 - 3)
            End If
            translateMatrix.Dispose()

            ' A turn of 0 degrees is the identity, so labels are drawn upright. The part's angle
            ' reaches them through the cosine and sine terms instead.
            rotateMatrix.RotateAt(0, New PointF(MatX, MatY), Drawing2D.MatrixOrder.Append)
            ' VecAng is in degrees. 0.017453293 converts degrees to radians for Cos and Sin, and
            ' 0.0174 is a rounded form of it used in some branches.
            VecAng = MosaicPart(i).Angle
            f.Graphics.Transform = rotateMatrix

            If MosaicPart(i).Name = "Methyl" Then
                f.Graphics.DrawString("C", BoldFont, OHbrush, TextX, TextY, rOpts)
                ' Each H sits 20 pixels from the center in direction Angle plus a fixed offset,
                ' the same direction its stub takes under the rotation above. GDI+ rotation and
                ' sine with y pointing down both turn clockwise on screen. The - 8 centers the
                ' letter. Example: Angle 0 with offset 90 gives (MatX - 8, MatY + 12), just below
                ' the lower stub.
                f.Graphics.DrawString("H", BoldFont, OHbrush, MatX + 20 * System.Math.Cos(0.017453293 * (VecAng + 90)) - 8, MatY + 20 * System.Math.Sin(0.017453293 * (VecAng + 90)) - 8, rOpts)
                f.Graphics.DrawString("H", BoldFont, OHbrush, MatX + 20 * System.Math.Cos(0.017453293 * (VecAng + 180)) - 8, MatY + 20 * System.Math.Sin(0.017453293 * (VecAng + 180)) - 8, rOpts)
                f.Graphics.DrawString("H", BoldFont, OHbrush, MatX + 20 * System.Math.Cos(0.017453293 * (VecAng + 270)) - 8, MatY + 20 * System.Math.Sin(0.017453293 * (VecAng + 270)) - 8, rOpts)
            ElseIf MosaicPart(i).Name = "Methylene" Then
                f.Graphics.DrawString("C", BoldFont, OHbrush, TextX, TextY, rOpts)
                f.Graphics.DrawString("H", BoldFont, OHbrush, MatX + 20 * System.Math.Cos(0.017453293 * (VecAng + 90)) - 8, MatY + 20 * System.Math.Sin(0.017453293 * (VecAng + 90)) - 8, rOpts)
                f.Graphics.DrawString("H", BoldFont, OHbrush, MatX + 20 * System.Math.Cos(0.017453293 * (VecAng + 270)) - 8, MatY + 20 * System.Math.Sin(0.017453293 * (VecAng + 270)) - 8, rOpts)
            ElseIf MosaicPart(i).Name = "Methine" Then
                f.Graphics.DrawString("C", BoldFont, OHbrush, TextX, TextY, rOpts)
                f.Graphics.DrawString("H", BoldFont, OHbrush, MatX + 20 * System.Math.Cos(0.017453293 * (VecAng + 90)) - 8, MatY + 20 * System.Math.Sin(0.017453293 * (VecAng + 90)) - 8, rOpts)
            ElseIf MosaicPart(i).Name = "C4" Then
                f.Graphics.DrawString("C", BoldFont, OHbrush, TextX, TextY, rOpts)
            ElseIf MosaicPart(i).Name = "Alcohol" Then
                f.Graphics.DrawString("O", BoldFont, OHbrush, TextX, TextY, rOpts)
                ' The H goes opposite angle 0, with different distances for x (12) and y (20).
                ' Example: Angle 0 puts it at (MatX - 20, MatY - 8), left of the O.
                f.Graphics.DrawString("H", BoldFont, OHbrush, MatX - 12 * System.Math.Cos(0.0174 * VecAng) - 8, MatY - 20 * System.Math.Sin(0.0174 * VecAng) - 8, rOpts)
            ElseIf MosaicPart(i).Name = "Chloride" Then
                f.Graphics.DrawString("Cl", BoldFont, OHbrush, TextX, TextY, rOpts)
            ElseIf MosaicPart(i).Name = "Bromide" Then
                f.Graphics.DrawString("Br", BoldFont, OHbrush, TextX, TextY, rOpts)
            ElseIf MosaicPart(i).Name = "Iodide" Then
                f.Graphics.DrawString("I", BoldFont, OHbrush, TextX, TextY, rOpts)
            ElseIf MosaicPart(i).Name = "Amine4" Then
                f.Graphics.DrawString("N", BoldFont, OHbrush, TextX, TextY, rOpts)
            ElseIf MosaicPart(i).Name = "NH" Then
                f.Graphics.DrawString("N", BoldFont, OHbrush, TextX, TextY, rOpts)
                ' 240 degrees points up and left, matching the short upper stub drawn for NH.
                f.Graphics.DrawString("H", BoldFont, OHbrush, MatX + 20 * System.Math.Cos(0.017453293 * (VecAng + 240)) - 8, MatY + 20 * System.Math.Sin(0.017453293 * (VecAng + 240)) - 8, rOpts)
            ElseIf MosaicPart(i).Name = "N" Then
                f.Graphics.DrawString("N", BoldFont, OHbrush, TextX, TextY, rOpts)
            ElseIf MosaicPart(i).Name = "NH2" Then
                f.Graphics.DrawString("N", BoldFont, OHbrush, TextX, TextY, rOpts)
                f.Graphics.DrawString("H", BoldFont, OHbrush, MatX + 20 * System.Math.Cos(0.017453293 * (VecAng + 120)) - 8, MatY + 20 * System.Math.Sin(0.017453293 * (VecAng + 120)) - 8, rOpts)
                f.Graphics.DrawString("H", BoldFont, OHbrush, MatX + 20 * System.Math.Cos(0.017453293 * (VecAng + 240)) - 8, MatY + 20 * System.Math.Sin(0.017453293 * (VecAng + 240)) - 8, rOpts)
            ElseIf MosaicPart(i).Name = "Ketone" Then
                f.Graphics.DrawString("C", BoldFont, OHbrush, TextX, TextY, rOpts)
                f.Graphics.DrawString("O", BoldFont, OHbrush, MatX + 25 * System.Math.Cos(0.017453293 * (VecAng + 270)) - 8, MatY + 25 * System.Math.Sin(0.017453293 * (VecAng + 270)) - 8, rOpts)
            ElseIf MosaicPart(i).Name = "Ester" Then
                ' C goes 9 pixels toward angle 0 and the single-bonded O 9 pixels the other way,
                ' both with the rounded constant. The second O is 27 pixels out at 292 degrees.
                ' Example: at Angle 0 that is about (MatX + 2, MatY - 33), just above the
                ' double-bond pair.
                f.Graphics.DrawString("C", BoldFont, OHbrush, MatX + 9 * System.Math.Cos(0.0174 * VecAng) - 8, MatY + 9 * System.Math.Sin(0.0174 * VecAng) - 8, rOpts)
                f.Graphics.DrawString("O", BoldFont, OHbrush, MatX + 27 * System.Math.Cos(0.0174 * (VecAng + 292)) - 8, MatY + 27 * System.Math.Sin(0.0174 * (VecAng + 292)) - 8, rOpts)
                f.Graphics.DrawString("O", BoldFont, OHbrush, MatX - 9 * System.Math.Cos(0.0174 * VecAng) - 8, MatY - 9 * System.Math.Sin(0.0174 * VecAng) - 8, rOpts)
            ElseIf MosaicPart(i).Name = "Ether" Then
                f.Graphics.DrawString("O", BoldFont, OHbrush, TextX, TextY, rOpts)
            ElseIf MosaicPart(i).Name = "Aldehyde" Then
                f.Graphics.DrawString("C", BoldFont, OHbrush, MatX + 9 * System.Math.Cos(0.0174 * VecAng) - 8, MatY + 9 * System.Math.Sin(0.0174 * VecAng) - 8, rOpts)
                f.Graphics.DrawString("O", BoldFont, OHbrush, MatX + 27 * System.Math.Cos(0.0174 * (VecAng + 292)) - 8, MatY + 27 * System.Math.Sin(0.0174 * (VecAng + 292)) - 8, rOpts)
                ' Where Ester puts its second O, the aldehyde puts H, 9 pixels back along the
                ' axis.
                f.Graphics.DrawString("H", BoldFont, OHbrush, MatX - 9 * System.Math.Cos(0.0174 * VecAng) - 8, MatY - 9 * System.Math.Sin(0.0174 * VecAng) - 8, rOpts)
            ElseIf MosaicPart(i).Name = "Acid" Then
                f.Graphics.DrawString("C", BoldFont, OHbrush, MatX + 9 * System.Math.Cos(0.0174 * VecAng) - 8, MatY + 9 * System.Math.Sin(0.0174 * VecAng) - 8, rOpts)
                f.Graphics.DrawString("O", BoldFont, OHbrush, MatX + 27 * System.Math.Cos(0.0174 * (VecAng + 292)) - 8, MatY + 27 * System.Math.Sin(0.0174 * (VecAng + 292)) - 8, rOpts)
                ' O sits 10 pixels back and H 22 pixels back along the axis. No bond line is drawn
                ' between them.
                f.Graphics.DrawString("O", BoldFont, OHbrush, MatX - 10 * System.Math.Cos(0.0174 * VecAng) - 8, MatY - 10 * System.Math.Sin(0.0174 * VecAng) - 8, rOpts)
                f.Graphics.DrawString("H", BoldFont, OHbrush, MatX - 22 * System.Math.Cos(0.0174 * VecAng) - 8, MatY - 22 * System.Math.Sin(0.0174 * VecAng) - 8, rOpts)
            ElseIf MosaicPart(i).Name = "Alkene" Then
                f.Graphics.DrawString("C", BoldFont, OHbrush, TextX, TextY, rOpts)
            ElseIf MosaicPart(i).Name = "AlkeneH" Then
                ' Same Side(1) test as the bond branch, placing H beside whichever slanted bond is
                ' a stub.
                If MosaicPart(i).Side(1) = 1 Then
                    f.Graphics.DrawString("C", BoldFont, OHbrush, TextX, TextY, rOpts)
                    f.Graphics.DrawString("H", BoldFont, OHbrush, MatX + 20 * System.Math.Cos(0.017453293 * (VecAng + 240)) - 8, MatY + 20 * System.Math.Sin(0.017453293 * (VecAng + 240)) - 8, rOpts)
                Else
                    f.Graphics.DrawString("C", BoldFont, OHbrush, TextX, TextY, rOpts)
                    f.Graphics.DrawString("H", BoldFont, OHbrush, MatX + 20 * System.Math.Cos(0.017453293 * (VecAng + 120)) - 8, MatY + 20 * System.Math.Sin(0.017453293 * (VecAng + 120)) - 8, rOpts)
                End If
            ElseIf MosaicPart(i).Name = "AlkeneH2" Then
                ' Two H labels at 120 and 240 degrees, one beside each stub.
                f.Graphics.DrawString("C", BoldFont, OHbrush, TextX, TextY, rOpts)
                f.Graphics.DrawString("H", BoldFont, OHbrush, MatX + 20 * System.Math.Cos(0.017453293 * (VecAng + 120)) - 8, MatY + 20 * System.Math.Sin(0.017453293 * (VecAng + 120)) - 8, rOpts)
                f.Graphics.DrawString("H", BoldFont, OHbrush, MatX + 20 * System.Math.Cos(0.017453293 * (VecAng + 240)) - 8, MatY + 20 * System.Math.Sin(0.017453293 * (VecAng + 240)) - 8, rOpts)
            End If

            rotateMatrix.Dispose()

            ' This test does not depend on the name chains above. A part gets a ring whenever
            ' Shape is 3, on top of anything its Name already drew.
            If MosaicPart(i).Shape = 3 Then
                ' Turns the ring frame by Angle - 60 about the center, replacing the upright label
                ' transform.
                transformMatrix.RotateAt(MosaicPart(i).Angle - 60, New PointF(MatX, MatY), Drawing2D.MatrixOrder.Append)
                f.Graphics.Transform = transformMatrix
                ' Regular hexagon of radius 25 with vertices every 60 degrees starting at angle 0.
                ' The 22 stands in for 25 times sin 60, about 21.65.
                Dim MyVertices() As PointF = {New PointF(MatX + 25, MatY), New PointF(MatX + 12.5, MatY - 22), New PointF(MatX - 12.5, MatY - 22), New PointF(MatX - 25, MatY), New PointF(MatX - 12.5, MatY + 22), New PointF(MatX + 12.5, MatY + 22)}
                f.Graphics.DrawPolygon(New Pen(Color.Black), MyVertices)
                ' Circle of radius 15 centered inside the hexagon.
                f.Graphics.DrawEllipse(New Pen(Color.Black), MatX - 15, MatY - 15, 30, 30)
                ' Every ring carries this bond from its right-hand vertex, running 25 to 35 pixels
                ' out; the turn by Angle - 60 points it where side 1 bonds. The branches below add
                ' a second bond.
                f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 25, MatY, MatX + 25 + 10, MatY)
                ' Phenyl keeps only the one bond drawn above.
                If MosaicPart(i).Name = "Phenyl" Then
                ElseIf MosaicPart(i).Name = "Ortho" Then
                    ' The second bond leaves the next vertex round, one step from the first, and
                    ' runs out to (x + 17, y - 30).
                    f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX + 13, MatY - 22, MatX + 17, MatY - 22 - 8)
                ElseIf MosaicPart(i).Name = "Meta" Then
                    ' The second bond leaves the vertex two steps round from the first.
                    f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX - 13, MatY - 22, MatX - 17, MatY - 22 - 8)
                ElseIf MosaicPart(i).Name = "Para" Then
                    ' The second bond leaves the opposite vertex and points straight away from the
                    ' first bond.
                    f.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), MatX - 25, MatY, MatX - 25 - 10, MatY)
                End If
                transformMatrix.Dispose()
            End If
        Next i
    End Sub
End Class
