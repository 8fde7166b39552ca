' Builds a colour-palette window entirely in code. The left panel sets one current colour through
' RGB sliders, a hex box, a random button or a swatch click, and the right panel shows colours
' derived from it by the chosen harmony rule. Each input path sets CurrentColor, then calls
' UpdateColorUI to sync the sliders and readouts, then GeneratePalette to rebuild the swatches.
' The Updating flag keeps slider events raised during that sync from re-entering the chain.
' Harmony colours come from converting to HSV, shifting hue, saturation or value, and converting
' back to RGB.
Imports System.Runtime.InteropServices

Public Class Form1

    ''' <summary>
    ''' Returns a GDI region handle with rounded corners; the caller owns that handle and releases
    ''' it with DeleteObject.
    ''' </summary>
    <DllImport("Gdi32.dll")>
    Private Shared Function CreateRoundRectRgn(
    ByVal nLeftRect As Integer,
    ByVal nTopRect As Integer,
    ByVal nRightRect As Integer,
    ByVal nBottomRect As Integer,
    ByVal nWidthEllipse As Integer,
    ByVal nHeightEllipse As Integer
) As IntPtr
    End Function

    <DllImport("Gdi32.dll")>
    Private Shared Function DeleteObject(ByVal hObject As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' The colour that every readout and harmony is derived from; RGB(86, 124, 230) is #567CE6,
    ''' which matches the initial text of the hex box and readout labels.
    ''' </summary>
    Private CurrentColor As Color = Color.FromArgb(86, 124, 230)
    ''' <summary>
    ''' True only while UpdateColorUI writes the sliders, so the ValueChanged events that it raises
    ''' are ignored.
    ''' </summary>
    Private Updating As Boolean
    Private ReadOnly rnd As New Random()

    Public Sub New()
        Me.Text = "Palette Studio 1.0"
        Me.Size = New Size(940, 720)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.BackColor = Color.FromArgb(245, 246, 250)
        Me.Font = New Font("Segoe UI", 9.0F)
        Me.Icon = My.Resources.p2
        ' InitializeRuntimeControls creates every control that UpdateColorUI writes to, so it has
        ' to run first; the sync then replaces the sliders' default 128 with the initial colour.
        InitializeRuntimeControls()
        ' Only the left-panel readouts are synced here, because Updating suppresses the slider
        ' handler; no swatches are built until the first colour or harmony change.
        UpdateColorUI(CurrentColor)
    End Sub

    ''' <summary>
    ''' Lays out the left panel from top to bottom with absolute positions, then adds a bordered
    ''' container to its right that holds the scrolling swatch area.
    ''' </summary>
    Private Sub InitializeRuntimeControls()
        Dim pnlLeft = New Panel With {
    .Dock = DockStyle.Left,
    .Width = 320,
    .BackColor = Color.White,
    .Padding = New Padding(20)
}
        Me.Controls.Add(pnlLeft)

        ' y is the running top edge of the next row, and each section adds its own height: the
        ' title is at 25, the harmony label at 70, the combo at 92 and the R label at 142.
        Dim y As Integer = 25

        Dim lblTitle = New Label With {
    .Text = "Palette Studio",
    .Font = New Font("Segoe UI", 14.0F, FontStyle.Bold),
    .AutoSize = True,
    .Location = New Point(20, y),
    .ForeColor = Color.FromArgb(30, 30, 30)
}
        pnlLeft.Controls.Add(lblTitle)

        y += 45

        Dim lblHarmony = New Label With {
    .Text = "Harmony Rule",
    .Location = New Point(20, y),
    .AutoSize = True,
    .ForeColor = Color.Gray
}
        pnlLeft.Controls.Add(lblHarmony)

        y += 22

        cmbHarmony = New ComboBox With {
    .Location = New Point(20, y),
    .Width = 280,
    .DropDownStyle = ComboBoxStyle.DropDownList,
    .FlatStyle = FlatStyle.Flat,
    .BackColor = Color.FromArgb(245, 245, 245)
}
        cmbHarmony.Items.AddRange({
    "Complementary",
    "Analogous",
    "Triadic",
    "Split Complementary",
    "Tetradic (Rectangle)",
    "Square",
    "Shades",
    "Monochromatic",
    "Pastel"
})
        ' Setting index 0 here triggers no palette rebuild, because the SelectedIndexChanged
        ' handler is attached only at the end of this method.
        cmbHarmony.SelectedIndex = 0
        pnlLeft.Controls.Add(cmbHarmony)

        y += 50

        lblR = New Label With {.Text = "R: 128", .Location = New Point(20, y), .AutoSize = True, .ForeColor = Color.Crimson, .Font = New Font("Segoe UI", 8.0F, FontStyle.Bold)}
        trkR = New TrackBar With {.Location = New Point(20, y + 18), .Width = 280, .Minimum = 0, .Maximum = 255, .TickStyle = TickStyle.None, .Value = 128}
        pnlLeft.Controls.Add(lblR)
        pnlLeft.Controls.Add(trkR)
        ' All three sliders share one handler, which rebuilds the colour from all three values
        ' together.
        AddHandler trkR.ValueChanged, AddressOf TrackBars_ValueChanged

        y += 65

        lblG = New Label With {.Text = "G: 128", .Location = New Point(20, y), .AutoSize = True, .ForeColor = Color.ForestGreen, .Font = New Font("Segoe UI", 8.0F, FontStyle.Bold)}
        trkG = New TrackBar With {.Location = New Point(20, y + 18), .Width = 280, .Minimum = 0, .Maximum = 255, .TickStyle = TickStyle.None, .Value = 128}
        pnlLeft.Controls.Add(lblG)
        pnlLeft.Controls.Add(trkG)
        AddHandler trkG.ValueChanged, AddressOf TrackBars_ValueChanged

        y += 65

        lblB = New Label With {.Text = "B: 128", .Location = New Point(20, y), .AutoSize = True, .ForeColor = Color.RoyalBlue, .Font = New Font("Segoe UI", 8.0F, FontStyle.Bold)}
        trkB = New TrackBar With {.Location = New Point(20, y + 18), .Width = 280, .Minimum = 0, .Maximum = 255, .TickStyle = TickStyle.None, .Value = 128}
        pnlLeft.Controls.Add(lblB)
        pnlLeft.Controls.Add(trkB)
        AddHandler trkB.ValueChanged, AddressOf TrackBars_ValueChanged
        y += 75

        Dim lblHexInput = New Label With {
    .Text = "Hex Color",
    .Location = New Point(20, y),
    .AutoSize = True,
    .ForeColor = Color.Gray
}
        pnlLeft.Controls.Add(lblHexInput)

        y += 22

        txtHexInput = New TextBox With {
    .Text = "#567CE6",
    .Location = New Point(20, y),
    .Width = 190,
    .BorderStyle = BorderStyle.FixedSingle,
    .Font = New Font("Consolas", 10.0F)
}
        pnlLeft.Controls.Add(txtHexInput)

        ' Typing in the hex box changes nothing until this button is clicked, since no handler
        ' watches the box's text.
        btnGenerate = New Button With {
    .Text = "Apply",
    .Location = New Point(220, y - 1),
    .Width = 80,
    .Height = 24,
    .FlatStyle = FlatStyle.Flat,
    .BackColor = Color.FromArgb(86, 124, 230),
    .ForeColor = Color.White,
    .Cursor = Cursors.Hand
}
        btnGenerate.FlatAppearance.BorderSize = 0
        AddHandler btnGenerate.Click, AddressOf BtnGenerate_Click
        pnlLeft.Controls.Add(btnGenerate)

        y += 55

        btnRandom = New Button With {
    .Text = "Random Color",
    .Location = New Point(20, y),
    .Width = 135,
    .Height = 36,
    .FlatStyle = FlatStyle.Flat,
    .BackColor = Color.FromArgb(240, 240, 240),
    .Cursor = Cursors.Hand
}
        AddHandler btnRandom.Click, AddressOf BtnRandom_Click
        pnlLeft.Controls.Add(btnRandom)

        btnCopy = New Button With {
    .Text = "Copy Hex",
    .Location = New Point(165, y),
    .Width = 135,
    .Height = 36,
    .FlatStyle = FlatStyle.Flat,
    .BackColor = Color.FromArgb(86, 124, 230),
    .ForeColor = Color.White,
    .Cursor = Cursors.Hand
}
        btnCopy.FlatAppearance.BorderSize = 0
        AddHandler btnCopy.Click, AddressOf BtnCopy_Click
        pnlLeft.Controls.Add(btnCopy)

        y += 60

        Dim lblSelected = New Label With {
    .Text = "Selected Preview",
    .Location = New Point(20, y),
    .AutoSize = True,
    .ForeColor = Color.Gray
}
        pnlLeft.Controls.Add(lblSelected)

        y += 22

        pnlPreview = New Panel With {
    .Location = New Point(20, y),
    .Size = New Size(280, 80),
    .BorderStyle = BorderStyle.None,
    .BackColor = CurrentColor
}
        pnlLeft.Controls.Add(pnlPreview)

        lblHex = New Label With {
    .Text = "#567CE6",
    .Location = New Point(20, y + 90),
    .AutoSize = True,
    .Font = New Font("Consolas", 11.0F, FontStyle.Bold),
    .ForeColor = Color.FromArgb(40, 40, 40)
}
        pnlLeft.Controls.Add(lblHex)
        lblKnownColor = New Label With {
            .Text = "N/A",
            .Location = New Point(175, y + 90),
            .AutoSize = True,
            .Font = New Font("Consolas", 9.0F),
            .ForeColor = Color.Gray
        }

        pnlLeft.Controls.Add(lblKnownColor)
        lblRGB = New Label With {
    .Text = "RGB(86, 124, 230)",
    .Location = New Point(20, y + 115),
    .AutoSize = True,
    .Font = New Font("Consolas", 9.0F),
    .ForeColor = Color.Gray
}
        pnlLeft.Controls.Add(lblRGB)

        lblHSV = New Label With {
    .Text = "HSV(224, 63, 90)",
    .Location = New Point(20, y + 140),
    .AutoSize = True,
    .Font = New Font("Consolas", 9.0F),
    .ForeColor = Color.Gray
}
        pnlLeft.Controls.Add(lblHSV)

        Dim pnlContainer = New Panel With {
    .Dock = DockStyle.None,
    .Location = New Point(330, 10),  ' Dodajemy dodatkowy odstęp
    .Size = New Size(580, 660),      ' Zmniejszamy szerokość, aby pasowało do okna
    .BorderStyle = BorderStyle.FixedSingle,
    .Padding = New Padding(30),      ' Większy padding dla lepszego odstępu w środku
    .BackColor = Color.FromArgb(245, 246, 250)
}
        Me.Controls.Add(pnlContainer)

        Dim lblPaletteTitle = New Label With {
    .Text = "Generated Palette",
    .Font = New Font("Segoe UI", 14.0F, FontStyle.Bold),
    .AutoSize = True,
    .Location = New Point(30, 25),
    .ForeColor = Color.FromArgb(30, 30, 30)
}
        pnlContainer.Controls.Add(lblPaletteTitle)

        ' Each swatch takes 140 + 2 × 12 margin = 164 px, so three fit per 520 px row (492 px).
        ' The 12-colour Pastel rule needs four rows of 244 px, more than 560, so AutoScroll adds a
        ' scrollbar.
        pnlPalette = New FlowLayoutPanel With {
    .Location = New Point(30, 65),
    .Size = New Size(520, 560),      ' Dostosowujemy wielkość FlowLayoutPanel
    .AutoScroll = True,
    .FlowDirection = FlowDirection.LeftToRight,
    .BorderStyle = BorderStyle.FixedSingle,
    .WrapContents = True
}
        pnlContainer.Controls.Add(pnlPalette)

        ' This is attached last, after pnlPalette exists, so GeneratePalette never runs against a
        ' panel that is not yet built; its (sender, e) signature lets it serve directly as the
        ' handler.
        AddHandler cmbHarmony.SelectedIndexChanged, AddressOf GeneratePalette
    End Sub

    ''' <summary>
    ''' Scans every KnownColor value, including system UI colours, and returns the name with the
    ''' smallest squared RGB distance. Alpha is not compared, and the square root is skipped because
    ''' it does not change which distance is smallest.
    ''' </summary>
    Private Function GetNearestKnownColor(c As Color) As String
        Dim closest = ""
        Dim minDist As Double = Double.MaxValue

        For Each known As KnownColor In [Enum].GetValues(GetType(KnownColor))
            Dim kc = Color.FromKnownColor(known)

            Dim dist = Math.Pow(CInt(c.R) - CInt(kc.R), 2) +
                   Math.Pow(CInt(c.G) - CInt(kc.G), 2) +
                   Math.Pow(CInt(c.B) - CInt(kc.B), 2)

            ' Strict less-than keeps the first entry in enum order when distances tie, for example
            ' when several entries share the exact RGB of the input.
            If dist < minDist Then
                minDist = dist
                closest = kc.Name
            End If
        Next

        Return closest
    End Function

    Private Sub TrackBars_ValueChanged(sender As Object, e As EventArgs)

        ' UpdateColorUI assigns the sliders one at a time. Without this return, its first
        ' assignment would build a colour from a new R and stale G and B, and the handler would
        ' re-enter the update chain.
        If Updating Then Return

        CurrentColor = Color.FromArgb(
        trkR.Value,
        trkG.Value,
        trkB.Value
    )

        UpdateColorUI(CurrentColor)
        GeneratePalette(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Accepts six hex digits or three-digit shorthand, with "#" and "0x" removed wherever they
    ''' appear. Any other length throws, and non-hex characters make Convert.ToInt32 throw; the
    ''' Apply handler's Catch handles both.
    ''' </summary>
    Private Function ParseHex(input As String) As Color

        input = input.Trim().
           Replace("#", "").
           Replace("0x", "")

        If input.Length = 3 Then
            ' Shorthand doubles each digit, so "F0A" becomes "FF00AA".
            input = input(0) & input(0) & input(1) & input(1) & input(2) & input(2)
        End If

        If input.Length <> 6 Then
            Throw New Exception()
        End If

        ' Each pair is read in base 16: "56" gives 86, "7C" gives 124 and "E6" gives 230.
        Return Color.FromArgb(
        Convert.ToInt32(input.Substring(0, 2), 16),
        Convert.ToInt32(input.Substring(2, 2), 16),
        Convert.ToInt32(input.Substring(4, 2), 16)
    )

    End Function

    ''' <summary>
    ''' CurrentColor is assigned only if ParseHex returns, so on a parse failure the colour and
    ''' palette stay unchanged and only the warning appears.
    ''' </summary>
    Private Sub BtnGenerate_Click(sender As Object, e As EventArgs)

        Try
            CurrentColor = ParseHex(txtHexInput.Text)
            UpdateColorUI(CurrentColor)
            GeneratePalette(Nothing, Nothing)
        Catch
            MessageBox.Show("Invalid hex color.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub

    Private Sub BtnRandom_Click(sender As Object, e As EventArgs)

        ' Next(256) returns 0 to 255, so every channel value can occur.
        CurrentColor = Color.FromArgb(
        rnd.Next(256),
        rnd.Next(256),
        rnd.Next(256)
        )

        UpdateColorUI(CurrentColor)
        GeneratePalette(Nothing, Nothing)

    End Sub

    Private Sub BtnCopy_Click(sender As Object, e As EventArgs)

        ' Copies the readout label rather than the text box, so the clipboard gets the #RRGGBB
        ' form last written by UpdateColorUI, not whatever was typed.
        Clipboard.SetText(lblHex.Text)

        btnCopy.Text = "Copied!"

        ' A Windows Forms timer raises Tick on the UI thread, so the lambda can set the button
        ' text directly. Each click starts its own timer, which stops and disposes itself on its
        ' first tick 1.2 s later.
        Dim resetTimer As New Timer With {
        .Interval = 1200
    }

        AddHandler resetTimer.Tick, Sub(s, ev)
                                        btnCopy.Text = "Copy Hex"
                                        resetTimer.Stop()
                                        resetTimer.Dispose()
                                    End Sub

        resetTimer.Start()

    End Sub

    ''' <summary>
    ''' Writes one colour into every left-panel view: the sliders, channel labels, preview, hex,
    ''' RGB, HSV, nearest named colour and the hex box. It does not rebuild the palette, so callers
    ''' follow it with GeneratePalette.
    ''' </summary>
    Private Sub UpdateColorUI(c As Color)

        Updating = True

        trkR.Value = Math.Min(255, Math.Max(0, CInt(c.R)))
        trkG.Value = Math.Min(255, Math.Max(0, CInt(c.G)))
        trkB.Value = Math.Min(255, Math.Max(0, CInt(c.B)))

        lblR.Text = "R: " & c.R
        lblG.Text = "G: " & c.G
        lblB.Text = "B: " & c.B

        pnlPreview.BackColor = c

        lblHex.Text = $"#{c.R:X2}{c.G:X2}{c.B:X2}"

        lblRGB.Text =
            $"RGB({c.R}, {c.G}, {c.B})"

        Dim hsvColor = RGBtoHSV(c)

        ' Hue is shown in degrees and saturation and value as percentages; for the start colour,
        ' 224.2°, 0.626 and 0.902 round to 224, 63 and 90.
        lblHSV.Text =
            $"HSV ({CInt(hsvColor.H)}, {CInt(hsvColor.S * 100)}, {CInt(hsvColor.V * 100)})"

        lblKnownColor.Text = GetNearestKnownColor(c)
        ' Rewrites the hex box in normalised form, so after Apply an input such as "abc" reads
        ' "#AABBCC".
        txtHexInput.Text = lblHex.Text

        Updating = False

    End Sub

    Private Sub GeneratePalette(sender As Object, e As EventArgs)

        ' Old swatches are removed first so that each call shows only the current harmony. Each is
        ' disposed, with its labels' fonts, so that their window and font handles are released.
        For i = pnlPalette.Controls.Count - 1 To 0 Step -1
            For Each child As Control In pnlPalette.Controls(i).Controls
                If TypeOf child Is Label Then child.Font.Dispose()
            Next
            ' Disposing a control removes it from its parent's collection, which is why the loop
            ' runs from the last index down; counting up would skip every other swatch.
            pnlPalette.Controls(i).Dispose()
        Next
        pnlPalette.Controls.Clear()

        ' The selected item's text picks the rule, so each combo entry must match a Case label in
        ' GetHarmonyColors exactly.
        Dim harmonyColors =
            GetHarmonyColors(
                CurrentColor,
                cmbHarmony.SelectedItem.ToString()
            )

        For Each c In harmonyColors

            Dim pnlSwatch = New Panel With {
            .Size = New Size(140, 220),
            .Margin = New Padding(12),
            .BackColor = Color.White,
            .Cursor = Cursors.Hand
        }
            ' The right and bottom edges of a GDI region are exclusive, so 141 and 221 cover the
            ' full 140×220 panel. The value 12 is the corner ellipse size. FromHrgn copies the
            ' region, so the handle is deleted once it is copied.
            Dim hRgn = CreateRoundRectRgn(0, 0, 141, 221, 12, 12)
            pnlSwatch.Region = Region.FromHrgn(hRgn)
            DeleteObject(hRgn)

            Dim pnlColor = New Panel With {
            .Size = New Size(140, 100),
            .Location = New Point(0, 0),
            .BackColor = c
        }
            pnlSwatch.Controls.Add(pnlColor)

            Dim hexLabel = New Label With {
            .Text = $"#{c.R:X2}{c.G:X2}{c.B:X2}",
            .Location = New Point(10, 110),
            .AutoSize = True,
            .Font = New Font("Consolas", 10.0F, FontStyle.Bold),
            .ForeColor = Color.FromArgb(50, 50, 50)
        }
            pnlSwatch.Controls.Add(hexLabel)

            Dim rgbLabel = New Label With {
    .Text = $"RGB ({c.R}, {c.G}, {c.B})",
    .Location = New Point(10, 132),
    .AutoSize = True,
    .Font = New Font("Segoe UI", 8.0F),
    .ForeColor = Color.Gray
}
            pnlSwatch.Controls.Add(rgbLabel)

            Dim hsvColor = RGBtoHSV(c)
            Dim hsvLabel = New Label With {
    .Text = $"HSV ({CInt(hsvColor.H)}, {CInt(hsvColor.S * 100)}, {CInt(hsvColor.V * 100)})",
    .Location = New Point(10, 154),
    .AutoSize = True,
    .Font = New Font("Segoe UI", 8.0F),
    .ForeColor = Color.Gray
}
            pnlSwatch.Controls.Add(hsvLabel)

            Dim knownLabel = New Label With {
    .Text = GetNearestKnownColor(c),
    .Location = New Point(10, 176),
    .AutoSize = True,
    .Font = New Font("Segoe UI", 8.0F),
    .ForeColor = Color.Gray
}
            pnlSwatch.Controls.Add(knownLabel)

            ' Each lambda captures this iteration's colour, so a click makes that swatch the
            ' current colour and rebuilds the palette around it. Clicks on the text labels are not
            ' passed to these handlers, so only the white card and the colour block respond.
            AddHandler pnlSwatch.Click, Sub(s, ev)
                                            CurrentColor = c
                                            UpdateColorUI(c)
                                            GeneratePalette(Nothing, Nothing)
                                        End Sub

            AddHandler pnlColor.Click, Sub(s, ev)
                                           CurrentColor = c
                                           UpdateColorUI(c)
                                           GeneratePalette(Nothing, Nothing)
                                       End Sub

            pnlPalette.Controls.Add(pnlSwatch)

        Next

    End Sub

    ''' <summary>
    ''' Converts the base to HSV once, then builds the list by rotating hue or stepping saturation
    ''' or value. A name with no matching Case returns an empty list, which leaves the palette
    ''' empty.
    ''' </summary>
    Private Function GetHarmonyColors(base As Color,
                                      harmony As String) As List(Of Color)

        Dim colors As New List(Of Color)
        Dim hsvColor = RGBtoHSV(base)

        Select Case harmony

            ' Mod 360 keeps rotated hues below 360: for the start colour, 224.2 + 180 = 404.2
            ' wraps to 44.2°, which converts to about RGB(230, 192, 86).
            Case "Complementary"

                colors.Add(base)
                colors.Add(HSVtoRGB((hsvColor.H + 180) Mod 360, hsvColor.S, hsvColor.V))

            Case "Analogous"

                ' Adding 360 before Mod keeps the hue within 0 to 360, so 10° − 30 gives 340°
                ' rather than −20°.
                colors.Add(HSVtoRGB((hsvColor.H - 30 + 360) Mod 360, hsvColor.S, hsvColor.V))
                colors.Add(base)
                colors.Add(HSVtoRGB((hsvColor.H + 30) Mod 360, hsvColor.S, hsvColor.V))

            Case "Triadic"

                colors.Add(base)
                colors.Add(HSVtoRGB((hsvColor.H + 120) Mod 360, hsvColor.S, hsvColor.V))
                colors.Add(HSVtoRGB((hsvColor.H + 240) Mod 360, hsvColor.S, hsvColor.V))

            ' Takes the two hues 30° either side of the complement, at 180 − 30 and 180 + 30.
            Case "Split Complementary"

                colors.Add(base)
                colors.Add(HSVtoRGB((hsvColor.H + 150) Mod 360, hsvColor.S, hsvColor.V))
                colors.Add(HSVtoRGB((hsvColor.H + 210) Mod 360, hsvColor.S, hsvColor.V))

            ' The rectangle is the base, the base + 60°, and the opposites of both (+180° and
            ' +240°).
            Case "Tetradic (Rectangle)"

                colors.Add(base)
                colors.Add(HSVtoRGB((hsvColor.H + 60) Mod 360, hsvColor.S, hsvColor.V))
                colors.Add(HSVtoRGB((hsvColor.H + 180) Mod 360, hsvColor.S, hsvColor.V))
                colors.Add(HSVtoRGB((hsvColor.H + 240) Mod 360, hsvColor.S, hsvColor.V))

            ' Four hues spaced 90° apart around the wheel.
            Case "Square"

                colors.Add(base)
                colors.Add(HSVtoRGB((hsvColor.H + 90) Mod 360, hsvColor.S, hsvColor.V))
                colors.Add(HSVtoRGB((hsvColor.H + 180) Mod 360, hsvColor.S, hsvColor.V))
                colors.Add(HSVtoRGB((hsvColor.H + 270) Mod 360, hsvColor.S, hsvColor.V))

            Case "Shades"

                ' Six values, 1.0, 0.85, 0.70, 0.55, 0.40 and 0.25, at the base hue and
                ' saturation. The base's own value is not used, so the base colour itself may not
                ' appear.
                For i = 0 To 5
                    Dim v = Math.Max(0.1, 1.0 - i * 0.15)
                    colors.Add(HSVtoRGB(hsvColor.H, hsvColor.S, v))
                Next

            Case "Monochromatic"

                ' Applies the same six steps to saturation while keeping the base value. A grey
                ' base has hue 0, so its steps come out as tints of red.
                For i = 0 To 5
                    Dim s = Math.Max(0.1, 1.0 - i * 0.15)
                    colors.Add(HSVtoRGB(hsvColor.H, s, hsvColor.V))
                Next

            Case "Pastel"

                ' Saturation is cut to 40% of the base's, capped at 0.3, and value is raised to at
                ' least 0.95; for the start colour, 0.626 × 0.4 ≈ 0.25 and 0.902 becomes 0.95.
                Dim pastelS As Double = Math.Min(0.3, hsvColor.S * 0.4)
                Dim pastelV As Double = Math.Max(0.95, hsvColor.V)

                ' Twelve hues 30° apart cover the whole wheel from the base hue. i Mod 3 scales
                ' saturation by 1, 0.9 or 0.8 in turn, so for the start colour i = 4 uses 0.25 ×
                ' 0.9 = 0.225.
                For i = 0 To 11
                    Dim h = (hsvColor.H + (i * 30)) Mod 360

                    Dim s = pastelS
                    Select Case i Mod 3
                        Case 1 : s *= 0.9
                        Case 2 : s *= 0.8
                    End Select

                    colors.Add(HSVtoRGB(h, s, pastelV))
                Next

            Case "Pastel2"

                colors.Add(MakePastel(base))
                colors.Add(MakePastel(HSVtoRGB((hsvColor.H + 20) Mod 360, hsvColor.S, hsvColor.V)))
                colors.Add(MakePastel(HSVtoRGB((hsvColor.H + 40) Mod 360, hsvColor.S, hsvColor.V)))
                colors.Add(MakePastel(HSVtoRGB((hsvColor.H + 180) Mod 360, hsvColor.S, hsvColor.V)))
                colors.Add(MakePastel(HSVtoRGB((hsvColor.H + 200) Mod 360, hsvColor.S, hsvColor.V)))
                colors.Add(MakePastel(HSVtoRGB((hsvColor.H + 220) Mod 360, hsvColor.S, hsvColor.V)))

            Case "Pastel3"
                Dim pastelS As Double = Math.Min(0.35, hsvColor.S * 0.45)
                Dim pastelV As Double = Math.Max(0.92, hsvColor.V)

                colors.Add(HSVtoRGB(hsvColor.H, pastelS, pastelV))
                colors.Add(HSVtoRGB((hsvColor.H + 20) Mod 360, pastelS * 0.95, pastelV))
                colors.Add(HSVtoRGB((hsvColor.H + 40) Mod 360, pastelS * 0.9, pastelV))
                colors.Add(HSVtoRGB((hsvColor.H + 180) Mod 360, pastelS, pastelV))
                colors.Add(HSVtoRGB((hsvColor.H + 200) Mod 360, pastelS * 0.95, pastelV))
                colors.Add(HSVtoRGB((hsvColor.H + 220) Mod 360, pastelS * 0.9, pastelV))

        End Select

        Return colors

    End Function

    ''' <summary>
    ''' H is in degrees from 0 up to 360; S and V are fractions from 0 to 1.
    ''' </summary>
    Private Structure HSV
        Public H As Double
        Public S As Double
        Public V As Double
    End Structure

    ''' <summary>
    ''' V is the largest channel, and S is the spread divided by V (0 for black). H is measured from
    ''' whichever channel is largest, with the three offsets 120° apart; greys keep H = 0.
    ''' </summary>
    Private Function RGBtoHSV(c As Color) As HSV

        Dim r = c.R / 255.0
        Dim g = c.G / 255.0
        Dim b = c.B / 255.0

        Dim max = Math.Max(r, Math.Max(g, b))
        Dim min = Math.Min(r, Math.Min(g, b))

        Dim result As New HSV()
        result.V = max
        result.S = If(max = 0, 0, (max - min) / max)

        If max <> min Then

            Dim d = max - min

            ' The three tests are not exclusive, so when two channels tie for largest the later
            ' test wins. The formulas agree there: r = g = 1 and b = 0 gives 60 either way.
            If max = r Then result.H = (60 * ((g - b) / d) + 360) Mod 360
            If max = g Then result.H = (60 * ((b - r) / d) + 120) Mod 360
            ' For #567CE6, blue is largest: d = 0.902 − 0.337 = 0.565, and 60 × (0.337 − 0.486) /
            ' 0.565 + 240 ≈ 224.2.
            If max = b Then result.H = (60 * ((r - g) / d) + 240) Mod 360

        End If

        Return result

    End Function

    ''' <summary>
    ''' A six-sector conversion: i picks the 60° sector and f is the position within it. p, q and t
    ''' are the flat, falling and rising channel levels for that sector.
    ''' </summary>
    Private Function HSVtoRGB(h As Double,
                              s As Double,
                              v As Double) As Color

        ' Mod 6 folds a hue of exactly 360° back into sector 0.
        Dim i = Convert.ToInt32(Math.Floor(h / 60)) Mod 6
        Dim f = h / 60 - Math.Floor(h / 60)

        Dim p = v * (1 - s)
        Dim q = v * (1 - f * s)
        Dim t = v * (1 - (1 - f) * s)

        Dim r As Double
        Dim g As Double
        Dim b As Double

        ' For 224.2°, S 0.626 and V 0.902, i = 3, f ≈ 0.737, p ≈ 0.337 and q ≈ 0.486. Sector 3
        ' then gives 86, 124, 230, which is the start colour again.
        Select Case i

            Case 0
                r = v : g = t : b = p
            Case 1
                r = q : g = v : b = p
            Case 2
                r = p : g = v : b = t
            Case 3
                r = p : g = q : b = v
            Case 4
                r = t : g = p : b = v
            Case Else
                r = v : g = p : b = q

        End Select

        ' CInt rounds to the nearest integer, with halves going to even; with S and V between 0
        ' and 1, every channel stays within 0 to 255.
        Return Color.FromArgb(
            CInt(r * 255),
            CInt(g * 255),
            CInt(b * 255)
        )

    End Function

    ''' <summary>
    ''' Moves a colour toward pastel with its hue unchanged: saturation becomes 45% of its own,
    ''' capped at 0.35, and value is raised to at least 0.92.
    ''' </summary>
    Private Function MakePastel(c As Color) As Color

        Dim hsvColor = RGBtoHSV(c)

        hsvColor.S = Math.Min(0.35, hsvColor.S * 0.45)
        hsvColor.V = Math.Max(0.92, hsvColor.V)

        Return HSVtoRGB(hsvColor.H, hsvColor.S, hsvColor.V)

    End Function

End Class
