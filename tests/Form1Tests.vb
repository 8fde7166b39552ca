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

End Class
