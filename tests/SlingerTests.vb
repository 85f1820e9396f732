''' <summary>
''' Drives the real form as the program creates it: mouse and paint events go through its
''' PictureBox, time through its Timer's Tick, and what it draws is read from DrawToBitmap.
''' </summary>
Public Class SlingerTests
    Implements IDisposable

    Private ReadOnly form As New Global.slinger.slinger()
    Private ReadOnly pb As PictureBox
    Private ReadOnly animatie As Timer

    Public Sub New()
        form.Show()
        pb = CType(form.Controls(0), PictureBox)
        animatie = CType(GetType(Global.slinger.slinger).GetField("_animatie", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), Timer)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub

    Private Sub Raise(name As String, target As Object, e As EventArgs)
        target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {e})
    End Sub

    Private Sub Ticks(n As Integer)
        For i = 1 To n
            Raise("OnTick", animatie, EventArgs.Empty)
        Next
    End Sub

    Private Sub Mouse(name As String, button As MouseButtons, x As Integer, y As Integer)
        Raise(name, pb, New MouseEventArgs(button, 1, x, y, 0))
    End Sub

    Private Function Render() As Bitmap
        Dim bmp As New Bitmap(pb.Width, pb.Height)
        pb.DrawToBitmap(bmp, New Rectangle(0, 0, pb.Width, pb.Height))
        Return bmp
    End Function

    Private Shared Function Dark(bmp As Bitmap, x As Integer, y As Integer) As Boolean
        Return bmp.GetPixel(x, y).GetBrightness() < 0.5
    End Function

    ''' <summary>The 10 px bob, not the 1 px line, covers the whole 5x5 square around (x, y).</summary>
    Private Sub AssertBob(x As Integer, y As Integer)
        Using bmp = Render()
            For dx = -2 To 2
                For dy = -2 To 2
                    Assert.True(Dark(bmp, x + dx, y + dy), $"no bob at ({x},{y})")
                Next
            Next
        End Using
    End Sub

    <Fact>
    Sub StartShowsPendulumAtFortyFiveDegreesLeft()
        Assert.Equal("Wiskundige slinger", form.Text)
        Assert.Equal(New Size(400, 400), form.ClientSize)
        Assert.Equal(New Size(400, 400), form.MinimumSize)
        Using bmp = Render()
            Assert.Equal(New Size(400, 400), bmp.Size)
            Assert.True(Dark(bmp, 200, 50)) ' pivot
            Assert.True(Dark(bmp, 130, 120)) ' line halfway
            Assert.False(Dark(bmp, 300, 300))
        End Using
        AssertBob(59, 191)
    End Sub

    <Fact>
    Sub SwingReachesOtherSideAfterHalfPeriod()
        Render()
        Ticks(36)
        AssertBob(341, 191)
    End Sub

    <Fact>
    Sub DragMovesBobAndReleaseSwingsFromThere()
        Render()
        Mouse("OnMouseDown", MouseButtons.Left, 59, 191)
        Assert.False(animatie.Enabled) ' the stopped timer holds the bob while dragged
        Mouse("OnMouseMove", MouseButtons.Left, 300, 150)
        AssertBob(300, 150)
        Using bmp = Render()
            Assert.True(Dark(bmp, 250, 100)) ' line follows
        End Using
        Mouse("OnMouseUp", MouseButtons.Left, 300, 150)
        Assert.True(animatie.Enabled)
        Ticks(30)
        AssertBob(100, 150)
    End Sub

    <Fact>
    Sub DragMistakes()
        ' A press away from the bob grabs nothing.
        Render()
        Mouse("OnMouseDown", MouseButtons.Left, 300, 300)
        Assert.True(animatie.Enabled)
        Mouse("OnMouseMove", MouseButtons.Left, 300, 150)
        AssertBob(59, 191)
        Mouse("OnMouseUp", MouseButtons.Left, 300, 150)

        ' Another button than the left does not move the bob.
        Mouse("OnMouseDown", MouseButtons.Right, 59, 191)
        Mouse("OnMouseMove", MouseButtons.Right, 300, 150)
        AssertBob(59, 191)
        Mouse("OnMouseUp", MouseButtons.Right, 300, 150)

        ' Above the pivot's height the bob is held on its horizontal line, and swings from 90 degrees.
        Mouse("OnMouseDown", MouseButtons.Left, 59, 191)
        Mouse("OnMouseMove", MouseButtons.Left, 80, 20)
        AssertBob(80, 50)
        Mouse("OnMouseUp", MouseButtons.Left, 80, 20)
        Ticks(27)
        AssertBob(320, 50)

        ' Straight above the pivot the bob is held on the pivot, stays there and can be dragged out again.
        Mouse("OnMouseDown", MouseButtons.Left, 320, 50)
        Mouse("OnMouseMove", MouseButtons.Left, 200, 20)
        AssertBob(200, 50)
        Mouse("OnMouseUp", MouseButtons.Left, 200, 20)
        Ticks(5)
        AssertBob(200, 50)
        Mouse("OnMouseDown", MouseButtons.Left, 200, 50)
        Mouse("OnMouseMove", MouseButtons.Left, 300, 150)
        AssertBob(300, 150)
    End Sub

    <Fact>
    Sub ResizeRecentresPivotAndCanvas()
        form.ClientSize = New Size(600, 400)
        Using bmp = Render()
            Assert.Equal(New Size(600, 400), bmp.Size)
            Assert.True(Dark(bmp, 300, 50))
            Assert.False(Dark(bmp, 590, 390))
        End Using
        AssertBob(159, 191)
    End Sub

End Class
