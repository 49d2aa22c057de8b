Public Class Mypoint

    Const NumPoints = 100
    ''' <summary>
    ''' Indexes run 0 to NumPoints, so there are 101 points.
    ''' </summary>
    Private x(NumPoints), y(NumPoints) As Integer
    Private sx(NumPoints), sy(NumPoints) As Integer
    Private lx, ly As Integer
    Dim BlackPen As Pen
    Dim colors(NumPoints) As Color
    Public Active As Boolean

    Sub New(ByVal limitx As Integer, ByVal limity As Integer)
        Dim c As Integer

        If limitx = 0 Then
            Active = False
            Exit Sub
        End If
        Active = True
        Dim rnd As New Random
        Randomize()

        For c = 0 To NumPoints
            x(c) = rnd.Next(0, limitx)
            y(c) = rnd.Next(0, limity)
            ' Next(0, 7) - 4 gives -4 to 2 and a zero is redrawn, so every point always moves on
            ' both axes.
            Do While sx(c) = 0
                sx(c) = rnd.Next(0, 7) - 4
            Loop
            Do While sy(c) = 0
                sy(c) = rnd.Next(0, 7) - 4
            Loop
        Next c
        lx = limitx
        ly = limity
        BlackPen = New Pen(Color.Black)
    End Sub


    Sub Move()
        Dim c As Integer 'counter
        Dim alpha As Double
        Dim green As Double
        Dim red As Double
        Dim blue As Double
        Dim t As Integer

        If Active = False Then
            Exit Sub
        End If

        ' Points bounce between the centre line and the right edge, testing the next position so
        ' they turn before stepping.
        For c = 0 To NumPoints

            '=======================================
            '--->Rebound if have reached the boundary
            '=======================================

            'Rebound on right bound
            If x(c) + sx(c) >= lx Then
                sx(c) = sx(c) * -1
            End If

            'Rebound on center (only when heading for it, so a point seeded left of it moves across)
            If x(c) + sx(c) <= lx / 2 And sx(c) < 0 Then
                sx(c) = sx(c) * -1
            End If

            'Rebound on below bound
            If y(c) + sy(c) >= ly Then
                sy(c) = sy(c) * -1
            End If

            'Rebound on upper bound
            If y(c) + sy(c) <= 0 Then
                sy(c) = sy(c) * -1
            End If

            '========================================
            '--->Now draw points and set next points
            '========================================

            'Set the points to display
            x(c) = x(c) + sx(c)
            y(c) = y(c) + sy(c)

            '==============================
            '---> Calculate the color value
            '==============================
            ' Setup the limits to reach maximum color
            t = x(c) - lx / 2
            ' Left of centre the alpha would be negative, which Color.FromArgb rejects; clamped
            ' points are invisible.
            If t < 0 Then t = 0
            ' The alpha: lx 800 and x 600 gives 200/400*255 = 127.5.
            alpha = t / (lx / 2) * 255
            red = y(c) / ly * 255
            green = 255 - y(c) / ly * 255
            blue = x(c) / lx * 255

            ' Points 0 to 50 are black, fading by alpha only.
            If c < NumPoints / 2 Then
                colors(c) = Color.FromArgb(alpha, 0, 0, 0)
            Else
                colors(c) = Color.FromArgb(alpha, red, green, blue)
            End If

        Next c

    End Sub

    ' Main Draw
    Sub Draw(ByRef gs As Graphics)
        Dim c As Integer 'counter

        If Active = False Then
            Exit Sub
        End If

        ' Positions advance before each draw.
        Move()

        For c = 0 To NumPoints
            Using PointPen As New Pen(colors(c))
                ' A one-pixel vertical line marks each point.
                gs.DrawLine(PointPen, x(c), y(c), x(c), y(c) - 1)
            End Using
        Next c

    End Sub
    '---------------------------------------------------------------------------------' End Main Draw sub
End Class
