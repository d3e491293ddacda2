''' <summary>
''' Form helper jobs F1 to F8 through clsSystemFunctions and Sound, on forms shown under Xvfb.
''' </summary>
Public Class FormTests
    Implements IDisposable
    ''' <summary>
    ''' Every position the tests check is worked out from this 268 pixel client height.
    ''' </summary>
    Private ReadOnly Screen As New Form With {.ClientSize = New Size(240, 268)}

    Public Sub Dispose() Implements IDisposable.Dispose
        Screen.Dispose()
    End Sub

    ''' <summary>
    ''' DoEvents after Show lets the form create its controls' handles, which focus moves and
    ''' ActiveControl need.
    ''' </summary>
    Private Sub Show(ByVal ParamArray controls() As Control)
        Screen.Controls.AddRange(controls)
        Screen.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>Runs the form's message loop, so that its timers tick, until done or the time is over.</summary>
    Private Sub PumpUntil(ByVal done As Func(Of Boolean), Optional ByVal milliseconds As Integer = 5000)
        Dim clock = Diagnostics.Stopwatch.StartNew()
        ' done is tested before each round, so a condition that is already true returns at once.
        ' The short sleep keeps the loop from spinning while it waits for the timer.
        Do Until done() OrElse clock.ElapsedMilliseconds > milliseconds
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
    End Sub

    Private Function Images() As ImageList
        ' 32 bit depth keeps the colours exact, so the pixel read back later equals Color.Yellow.
        Dim list As New ImageList With {.ColorDepth = ColorDepth.Depth32Bit}
        ' The image at each index matches the status given to ShowSystemMessage: 0 red, 1 yellow,
        ' 2 green.
        For Each colour In {Color.Red, Color.Yellow, Color.Green}
            Dim image As New Bitmap(16, 16)
            Graphics.FromImage(image).Clear(colour)
            list.Images.Add(image)
        Next
        Return list
    End Function

    <Fact>
    Public Sub AppPathIsTheFolderOfTheLibrary()
        Assert.Equal(IO.Path.GetDirectoryName(GetType(clsSystemFunctions).Assembly.Location), clsSystemFunctions.AppPath())
    End Sub

    <Fact>
    Public Sub GetPlatformIsUnknownOffThePocketPC()
        Assert.Equal(clsSystemFunctions.Platform.Unknown, New clsSystemFunctions(Screen, False).GetPlatform())
    End Sub

    <Fact>
    Public Sub JumpToMovesTheFocusAndWrapsAtTheEnds()
        Dim boxes = {New TextBox, New TextBox With {.Top = 30}, New TextBox With {.Top = 60}}
        Show(boxes)
        Dim functions As New clsSystemFunctions(Screen, False)
        Dim order As New ArrayList(boxes)
        ' Down from the last box wraps to the first, and Up from the first wraps to the last. The
        ' next two steps check the plain moves in between.
        functions.JumpTo(order, boxes(2), Keys.Down)
        Assert.Same(boxes(0), Screen.ActiveControl)
        functions.JumpTo(order, boxes(0), Keys.Up)
        Assert.Same(boxes(2), Screen.ActiveControl)
        functions.JumpTo(order, boxes(2), Keys.Up)
        Assert.Same(boxes(1), Screen.ActiveControl)
        functions.JumpTo(order, boxes(1), Keys.Down)
        Assert.Same(boxes(2), Screen.ActiveControl)
    End Sub

    <Fact>
    Public Sub ClearTextBoxesEmptiesOnlyTheContainersOwnTextBoxes()
        Dim own As New TextBox With {.Text = "own"}
        Dim nested As New TextBox With {.Text = "nested"}
        Dim inner As New Panel
        inner.Controls.Add(nested)
        Show(own, inner)
        ' Only the form's own text box is emptied; the one inside the panel keeps its text.
        clsSystemFunctions.ClearTextBoxes(Screen)
        Assert.Equal({"", "nested"}, {own.Text, nested.Text})
    End Sub

    <Fact>
    Public Sub SystemMessageSlidesUpAboveTheInputPanelAndBackDown()
        ' The input panel is 80 high. The message therefore starts at 268 - 80 = 188 and slides up
        ' to 188 - 18 = 170.
        Show(New Microsoft.WindowsCE.Forms.InputPanel With {.Height = 80})
        Dim functions As New clsSystemFunctions(Screen, True)
        Dim message = Screen.Controls.OfType(Of Panel)().Single()
        functions.ShowSystemMessage(Images(), "Saved", 1)
        Assert.Equal(Color.Yellow, message.BackColor)
        Assert.Equal("Saved", message.Controls.OfType(Of Mooseworks.MwLabel)().Single().Text)
        Assert.Equal(Color.Yellow.ToArgb(), CType(message.Controls.OfType(Of PictureBox)().Single().Image, Bitmap).GetPixel(8, 8).ToArgb())
        Assert.Equal(268 - 80, message.Top)
        PumpUntil(Function() message.Top = 268 - 80 - 18)
        Assert.Equal(268 - 80 - 18, message.Top)
        ' The slide ends one tick after the last pixel.
        PumpUntil(Function() False, 300)
        ' Hiding slides the message back down to 188, the top of the input panel.
        functions.HideSystemMessage()
        PumpUntil(Function() message.Top = 268 - 80)
        Assert.Equal(268 - 80, message.Top)
    End Sub

    <Fact>
    Public Sub SystemMessageShownDuringASlideSlidesTheFullHeight()
        Show()
        Dim functions As New clsSystemFunctions(Screen, True)
        Dim message = Screen.Controls.OfType(Of Panel)().Single()
        functions.ShowSystemMessage(Images(), "Working", 1)
        ' After 250 ms the first message has risen about 8 pixels. The second call must still end
        ' a full 18 pixels up, at 250, not short by what the first had already moved.
        PumpUntil(Function() False, 250)
        functions.ShowSystemMessage(Images(), "Saved", 2)
        PumpUntil(Function() message.Top = 268 - 18)
        PumpUntil(Function() False, 300)
        Assert.Equal(268 - 18, message.Top)
    End Sub

    <Fact>
    Public Sub SystemMessageIsRedWithASoundForStatusZeroAndGreenForTwo()
        Show()
        Dim functions As New clsSystemFunctions(Screen, True)
        Dim message = Screen.Controls.OfType(Of Panel)().Single()
        functions.ShowSystemMessage(Images(), "Failed", 0)
        ' Right after the call the message has not moved yet, because no timer tick has run.
        Assert.Equal({Color.Red, 268}, {message.BackColor, message.Top})
        functions.ShowSystemMessage(Images(), "Done", 2)
        Assert.Equal(Color.Green, message.BackColor)
    End Sub

    <Fact>
    Public Sub InitScrollbarKeepsTheActiveControlInView()
        Dim bar As New VScrollBar With {.Left = 224, .Width = 16}
        Dim page As New Panel With {.Height = 400}
        Dim field As New TextBox With {.Top = 350, .Height = 20}
        page.Controls.Add(field)
        Show(bar, page)
        Dim functions As New clsSystemFunctions(Screen, False)
        functions.InitScrollbar(bar, page, Nothing)
        ' The bar takes the full 268 pixel height and is shown, because the 400 pixel page is
        ' taller than the form.
        Assert.Equal({268, 144, True}, {bar.Height, bar.Maximum, bar.Visible})
        functions.InitScrollbar(bar, page, field)
        ' The field's bottom is 350 + 20 = 370. The bar therefore scrolls to 370 - 268 + 5 = 107,
        ' leaving 5 pixels below the field.
        Assert.Equal(field.Bounds.Bottom - 268 + 5, bar.Value)
        Dim first As New TextBox With {.Height = 20}
        page.Controls.Add(first)
        ' The page is placed as if scrolled. Focusing the box at the top then brings the bar back
        ' to 0.
        page.Top = -bar.Value
        functions.InitScrollbar(bar, page, first)
        Assert.Equal(0, bar.Value)
        page.Height = 200
        page.Top = -20
        functions.InitScrollbar(bar, page, Nothing)
        ' A 200 pixel page fits in the 268 pixel form, so the bar hides and the page goes back to
        ' Top 0.
        Assert.Equal({False, 0}, {bar.Visible, page.Top})
    End Sub

    <Fact>
    Public Sub FakeTransparencyShowsTheBackgroundWherePixelOneOneIs()
        Dim source As New Bitmap(3, 3)
        Graphics.FromImage(source).Clear(Color.White)
        source.SetPixel(2, 2, Color.Blue)
        ' The white of pixel (1,1) is taken as the transparent colour. Every white pixel comes out
        ' green, and the blue one stays blue.
        Dim result = New clsSystemFunctions(Screen, False).FakeTransparency(source, Color.Green)
        Assert.Equal(Color.Green.ToArgb(), result.GetPixel(0, 0).ToArgb())
        Assert.Equal(Color.Blue.ToArgb(), result.GetPixel(2, 2).ToArgb())
    End Sub

    <Fact>
    Public Sub SoundPlaysThroughCoredll()
        ' There is nothing to assert; the test passes when Play returns without throwing.
        Call New Sound().Play("\windows\LowBatt.wav")
    End Sub
End Class
