Imports System.Reflection

''' <summary>
''' Drives Form1 as Program.Main creates it: a new Form1, shown, its controls found by name.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    Private ReadOnly form As Form1

    Public Sub New()
        form = New Form1()
        form.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub

    Private Function Ctl(Of T As Control)(name As String) As T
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
        Assert.Empty(Ctl(Of FlowLayoutPanel)("pnlPalette").Controls)
    End Sub

    Private Function Swatches() As List(Of Control)
        Return Ctl(Of FlowLayoutPanel)("pnlPalette").Controls.Cast(Of Control)().ToList()
    End Function

    Private Function Hexes() As String()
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
        cmb.SelectedIndex = (cmb.Items.IndexOf(rule) + 1) Mod cmb.Items.Count
        cmb.SelectedItem = rule
        Assert.Equal(count, Swatches().Count)
        For Each swatch In Swatches()
            Assert.NotNull(swatch.Region)
            Dim c = swatch.Controls(0).BackColor
            Assert.Equal($"#{c.R:X2}{c.G:X2}{c.B:X2}", swatch.Controls(1).Text)
            Assert.Equal($"RGB ({c.R}, {c.G}, {c.B})", swatch.Controls(2).Text)
            Assert.Matches("^HSV \(\d+, \d+, \d+\)$", swatch.Controls(3).Text)
            Assert.NotEmpty(swatch.Controls(4).Text)
        Next
        If hexList IsNot Nothing Then Assert.Equal(hexList.Split(" "c), Hexes())
    End Sub

End Class
