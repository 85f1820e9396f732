Imports System.Drawing.Drawing2D
Public Class slinger

    ''' <summary>
    ''' Line length in pixels, also used directly in sqrt(9.81 / lengte).
    ''' </summary>
    Private lengte As Double
    Private Const MIDDELPUNT_Y As Integer = 50

    ' Het startpunt
    Private tijd As Double
    ''' <summary>
    ''' Bob offset from the pivot in pixels, y pointing down. Paint sets it while swinging and
    ''' MouseMove while dragging.
    ''' </summary>
    Private positieslinger_x As Double
    Private positieslinger_y As Double
    Private middelpunt_x As Integer

    Private dragging As Boolean
    ''' <summary>
    ''' Starting amplitude in radians; negative swings out to the left.
    ''' </summary>
    Private theta0 As Double
    Private theta As Double

    Private WithEvents pb As PictureBox
    Private WithEvents animatie As Timer

    Public Sub New()

        InitializeComponent()

        ' Instelling van de variabelen
        lengte = 200
        tijd = 0

        ' Instelling van het formulier
        Me.ClientSize = New Size(400, 400)
        Me.Text = "Wiskundige slinger"

        ' Instellen van de picture box
        pb = New PictureBox
        pb.Location = New Point(0, 0)
        pb.Size = New Size(Me.ClientSize.Width, Me.ClientSize.Height)
        pb.BackColor = Color.White
        Me.DoubleBuffered = True
        Me.MinimumSize = New Size(400, 400)

        ' De variabele dragging wordt gevult met false
        dragging = False

        ' Instelling van de timer
        animatie = New Timer
        animatie.Interval = 100
        animatie.Start()

        ' Instelling van de beginhoek, namelijk tan(y/x)
        theta0 = Math.PI / -4

        Me.Controls.Add(pb)
        ' The handler recentres the pivot and stretches pb to the new client size.
        AddHandler Me.Resize, AddressOf slinger_Resize

        ' Het middelpunt is afhankelijk van de formulierbreedte
        middelpunt_x = Me.ClientSize.Width \ 2

    End Sub

    ' Wanneer de gebruiker met de muisknop klikt op de slinger
    Private Sub pb_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pb.MouseDown

        ' Hit box is 10 by 10 pixels around the bob centre, matching the 10-pixel bob drawn in
        ' Paint, which also keeps the offsets below current.
        If e.X > middelpunt_x + positieslinger_x - 5 AndAlso _
           e.X < middelpunt_x + positieslinger_x + 5 AndAlso _
           e.Y > MIDDELPUNT_Y + positieslinger_y - 5 AndAlso _
           e.Y < MIDDELPUNT_Y + positieslinger_y + 5 Then

            ' Stop de animatie
            animatie.Stop()

            ' Instellen dat de gebruiker de slinger aan het verplaatsen is
            dragging = True

        End If

    End Sub

    ' Als de gebruiker met de muis sleept
    Private Sub pb_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pb.MouseMove

        ' MouseDown starts a drag with any button, but only a left-button drag moves the bob.
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso dragging Then

            'De hoek verandert
            positieslinger_x = e.X - middelpunt_x
            positieslinger_y = e.Y - MIDDELPUNT_Y

            ' A bob dragged to or above pivot height is held on the horizontal line at plus or
            ' minus pi/2; straight above the pivot, that puts it on the pivot.
            If positieslinger_y <= 0 AndAlso positieslinger_x <= 0 Then

                positieslinger_y = 0
                theta0 = Math.PI / -2

            ElseIf positieslinger_y <= 0 AndAlso positieslinger_x > 0 Then

                positieslinger_y = 0
                theta0 = Math.PI / 2

            Else

                ' Angle from the downward vertical, positive to the right: x = 100, y = 100 gives
                ' pi/4.
                theta0 = Math.Atan(positieslinger_x / positieslinger_y)

            End If

            ' Tijdreset
            tijd = 0

            ' Gebruikt de stelling van Pythagoras
            ' c² = a² + b²
            lengte = Math.Sqrt(positieslinger_x * positieslinger_x + _
                     positieslinger_y * positieslinger_y)

            ' Forceert een herschildering van het object
            pb.Invalidate()

        End If

    End Sub

    ' Als de gebruiker de muisknop los laat
    Private Sub pb_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pb.MouseUp

        ' Start de animatie
        animatie.Start()

        ' Instelling van dragging op false
        dragging = False

    End Sub

    ' Om de slinger te tekenen
    Private Sub pb_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pb.Paint

        ' De slinger laten zwingen; a bob on the pivot (length 0) stays there
        If Not dragging AndAlso lengte > 0 Then

            ' Formule om te wisselen in welke hoek de slinger staat
            theta = theta0 * Math.Cos(Math.Sqrt(9.81 / lengte) * 4 * tijd)

            ' Gebruikt goniometrie om te berekenen waar de slinger zich bevind
            positieslinger_y = lengte * Math.Cos(theta)
            positieslinger_x = lengte * Math.Sin(theta)

        End If

        ' Tekenen: maakt een zwarte bol, 4 pixels, op het middelpunt
        e.Graphics.FillEllipse(Brushes.Black, middelpunt_x - 2, MIDDELPUNT_Y - 2, 4, 4)

        ' Tekenen: maakt, indien bovenstaande gegevens juist werden uitgerekend,
        ' de slinger weer
        e.Graphics.FillEllipse(Brushes.Black, _
                               Convert.ToSingle(middelpunt_x + positieslinger_x - 5), _
                               Convert.ToSingle(MIDDELPUNT_Y + positieslinger_y - 5), _
                               10, 10)

        ' DRAW door te cast als single
        e.Graphics.DrawLine(Pens.Black, _
                            middelpunt_x, MIDDELPUNT_Y, _
                            Convert.ToSingle(middelpunt_x + positieslinger_x), _
                            Convert.ToSingle(MIDDELPUNT_Y + positieslinger_y))

    End Sub

    ' Timer
    Private Sub animatie_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles animatie.Tick

        ' tijd gains 0.1 per 100 ms tick; Paint scales it by 4, so with lengte 200 one swing
        ' period is 2 pi / (4 sqrt(9.81/200)), about 7.1, or roughly 71 ticks.
        tijd += 0.1

        pb.Invalidate()

    End Sub

    Private Sub slinger_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        middelpunt_x = Me.ClientSize.Width \ 2

        pb.Location = New Point(0, 0)
        pb.Size = New Size(Me.ClientSize.Width, Me.ClientSize.Height)
        pb.BackColor = Color.White
    End Sub

End Class
