Imports System.Reflection

''' <summary>
''' Drives Form1 as Program.Main creates it: a new Form1, shown, its controls found by name.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' A fresh Form1 for each test, because xUnit builds a new instance of this class per test, so
    ''' every test starts from the default colour #567CE6.
    ''' </summary>
    Private ReadOnly form As Form1

    Public Sub New()
        form = New Form1()
        form.Show()
        ' Lets the shown form handle the window messages queued by Show before any assertion reads
        ' its controls.
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing the form here keeps it out of Application.OpenForms, which Apply searches for
        ' any open form other than the current one.
        form.Dispose()
    End Sub

    Private Function Ctl(Of T As Control)(name As String) As T
        ' Reads a private instance field of Form1 by name. A misspelled name makes GetField return
        ' Nothing, so the GetValue call throws instead of returning Nothing.
        Return CType(GetType(Form1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), T)
    End Function

    <Fact>
    Public Sub StartShowsTheDefaultColour()
        Assert.Equal("Palette Studio 1.0", form.Text)
        Assert.Equal("#567CE6", Ctl(Of Label)("lblHex").Text)
        Assert.Equal("#567CE6", Ctl(Of TextBox)("txtHexInput").Text)
        Assert.Equal("RGB(86, 124, 230)", Ctl(Of Label)("lblRGB").Text)
        Assert.Equal("HSV (224, 63, 90)", Ctl(Of Label)("lblHSV").Text)
        Assert.Equal("RoyalBlue", Ctl(Of Label)("lblKnownColor").Text)
        Assert.Equal({86, 124, 230}, {Ctl(Of TrackBar)("trkR").Value, Ctl(Of TrackBar)("trkG").Value, Ctl(Of TrackBar)("trkB").Value})
        Assert.Equal(Color.FromArgb(86, 124, 230).ToArgb(), Ctl(Of Panel)("pnlPreview").BackColor.ToArgb())
        Assert.Equal(9, Ctl(Of ComboBox)("cmbHarmony").Items.Count)
        Assert.Equal("Complementary", Ctl(Of ComboBox)("cmbHarmony").SelectedItem)
        ' Complementary is selected at start, yet the palette stays empty until a rule is chosen.
        Assert.Empty(Ctl(Of FlowLayoutPanel)("pnlPalette").Controls)
    End Sub

    Private Function Swatches() As List(Of Control)
        Return Ctl(Of FlowLayoutPanel)("pnlPalette").Controls.Cast(Of Control)().ToList()
    End Function

    Private Function Hexes() As String()
        ' Each swatch's children come in a fixed order: colour block, hex, RGB, HSV, then a
        ' non-empty label. Index 1 is the hex text.
        Return Swatches().Select(Function(s) s.Controls(1).Text).ToArray()
    End Function

    <Theory>
    <InlineData("Complementary", 2, "#567CE6 #E6C056")>
    <InlineData("Analogous", 3, Nothing)>
    <InlineData("Triadic", 3, Nothing)>
    <InlineData("Split Complementary", 3, Nothing)>
    <InlineData("Tetradic (Rectangle)", 4, Nothing)>
    <InlineData("Square", 4, Nothing)>
    <InlineData("Shades", 6, Nothing)>
    <InlineData("Monochromatic", 6, Nothing)>
    <InlineData("Pastel", 12, Nothing)>
    Public Sub HarmonyRuleBuildsItsSwatches(rule As String, count As Integer, hexList As String)
        Dim cmb = Ctl(Of ComboBox)("cmbHarmony")
        ' Moves the selection off the rule first, so setting SelectedItem always changes the
        ' selection. This matters for Complementary, which is already selected. If the rule is at
        ' index 8, (8 + 1) Mod 9 = 0 wraps to the first item.
        cmb.SelectedIndex = (cmb.Items.IndexOf(rule) + 1) Mod cmb.Items.Count
        cmb.SelectedItem = rule
        Assert.Equal(count, Swatches().Count)
        For Each swatch In Swatches()
            Assert.NotNull(swatch.Region)
            Dim c = swatch.Controls(0).BackColor
            ' X2 gives two uppercase digits per channel, so a channel of 5 becomes "05".
            Assert.Equal($"#{c.R:X2}{c.G:X2}{c.B:X2}", swatch.Controls(1).Text)
            ' Swatch labels read "RGB (" with a space, while the main lblRGB reads "RGB(" without
            ' one.
            Assert.Equal($"RGB ({c.R}, {c.G}, {c.B})", swatch.Controls(2).Text)
            Assert.Matches("^HSV \(\d+, \d+, \d+\)$", swatch.Controls(3).Text)
            Assert.NotEmpty(swatch.Controls(4).Text)
        Next
        ' Only Complementary has an exact list. The current colour comes first and is followed by
        ' one other.
        If hexList IsNot Nothing Then Assert.Equal(hexList.Split(" "c), Hexes())
    End Sub

    ''' <summary>The labels, hex box, sliders and preview show c, and the palette is rebuilt around it.</summary>
    Private Sub AssertShows(c As Color)
        Dim hex = $"#{c.R:X2}{c.G:X2}{c.B:X2}"
        Assert.Equal(hex, Ctl(Of Label)("lblHex").Text)
        Assert.Equal(hex, Ctl(Of TextBox)("txtHexInput").Text)
        Assert.Equal($"RGB({c.R}, {c.G}, {c.B})", Ctl(Of Label)("lblRGB").Text)
        Assert.Equal({CInt(c.R), CInt(c.G), CInt(c.B)}, {Ctl(Of TrackBar)("trkR").Value, Ctl(Of TrackBar)("trkG").Value, Ctl(Of TrackBar)("trkB").Value})
        Assert.Equal(c.ToArgb(), Ctl(Of Panel)("pnlPreview").BackColor.ToArgb())
        ' The first swatch matching the current colour shows that the palette was rebuilt around
        ' it.
        Assert.Equal(hex, Hexes().FirstOrDefault())
    End Sub

    <Fact>
    Public Sub SliderSetsTheColour()
        ' Setting Value updates the form synchronously. With G 124 and B 230 unchanged, V =
        ' 255/255 = 100 and S = (255−124)/255 ≈ 51. The hue is 360 − 60·(230−124)/131 ≈ 311.
        Ctl(Of TrackBar)("trkR").Value = 255
        Assert.Equal("R: 255", Ctl(Of Label)("lblR").Text)
        Assert.Equal("HSV (311, 51, 100)", Ctl(Of Label)("lblHSV").Text)
        AssertShows(Color.FromArgb(255, 124, 230))
    End Sub

    ''' <summary>Types input into the hex box and clicks Apply; returns the warning it showed, if any.</summary>
    Private Function Apply(input As String) As String
        Dim warning As String = Nothing
        ' The warning is a modal MessageBox, so a timer started before the click closes it.
        Dim closer As New Timer With {.Interval = 100}
        AddHandler closer.Tick, Sub()
                                    ' A modal box pumps its own messages, so this tick runs while
                                    ' PerformClick is still blocked. Ticks repeat every 100 ms
                                    ' until a second form appears.
                                    Dim box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f IsNot form)
                                    If box Is Nothing Then Return
                                    closer.Stop()
                                    ' Captures the box's message through its private text field
                                    ' before closing it.
                                    warning = CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                                    box.Close()
                                End Sub
        closer.Start()
        Ctl(Of TextBox)("txtHexInput").Text = input
        ' If a warning is shown, this call returns only after the timer closes the box. With no
        ' warning, warning stays Nothing.
        Ctl(Of Button)("btnGenerate").PerformClick()
        ' Disposing the timer keeps it from ticking during later tests.
        closer.Dispose()
        Return warning
    End Function

    <Theory>
    <InlineData("#12AB34", "#12AB34")>
    <InlineData("F0A", "#FF00AA")>
    <InlineData("0x12ab34", "#12AB34")>
    Public Sub ApplySetsTheColourFromHex(input As String, expected As String)
        Assert.Null(Apply(input))
        AssertShows(ColorTranslator.FromHtml(expected))
    End Sub

    <Theory>
    <InlineData("")>
    <InlineData("GGGGGG")>
    Public Sub ApplyWarnsOnInputThatIsNotAColour(input As String)
        Assert.Equal("Invalid hex color.", Apply(input))
        ' Rejected input leaves the default colour in place and builds no palette.
        Assert.Equal("#567CE6", Ctl(Of Label)("lblHex").Text)
        Assert.Equal(86, Ctl(Of TrackBar)("trkR").Value)
        Assert.Empty(Swatches())
    End Sub

    <Fact>
    Public Sub RandomColorSetsAColour()
        Ctl(Of Button)("btnRandom").PerformClick()
        ' The colour is random, so the expected value is read back from the sliders. The check is
        ' that every other display agrees with them.
        AssertShows(Color.FromArgb(Ctl(Of TrackBar)("trkR").Value, Ctl(Of TrackBar)("trkG").Value, Ctl(Of TrackBar)("trkB").Value))
    End Sub

    <Fact>
    Public Sub CopyHexPutsTheHexOnTheClipboard()
        Dim btnCopy = Ctl(Of Button)("btnCopy")
        ' Seeding different text keeps a stale "#567CE6" on the clipboard from passing the test.
        Clipboard.SetText("none")
        btnCopy.PerformClick()
        Dim clock = Stopwatch.StartNew()
        Assert.Equal("#567CE6", Clipboard.GetText())
        Assert.Equal("Copied!", btnCopy.Text)
        ' The label reverts through the message loop, so the wait pumps messages. The 3000 ms
        ' bound makes a stuck label fail instead of hang.
        While btnCopy.Text = "Copied!" AndAlso clock.ElapsedMilliseconds < 3000
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Assert.Equal("Copy Hex", btnCopy.Text)
        ' The revert must land between 1100 and 2000 ms after the click.
        Assert.InRange(clock.ElapsedMilliseconds, 1100, 2000)
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub SwatchClickMakesItsColourCurrent(onColourBlock As Boolean)
        Ctl(Of ComboBox)("cmbHarmony").SelectedItem = "Triadic"
        Dim swatch = Swatches()(1)
        Dim c = swatch.Controls(0).BackColor
        Dim target = If(onColourBlock, swatch.Controls(0), swatch)
        ' OnClick is protected and these controls have no PerformClick, so it is invoked through
        ' reflection to raise Click.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {EventArgs.Empty})
        AssertShows(c)
        Assert.Equal(3, Swatches().Count)
        ' Still three swatches, but the clicked one is disposed, which shows the palette was
        ' rebuilt from new controls.
        Assert.True(swatch.IsDisposed)
    End Sub

End Class
