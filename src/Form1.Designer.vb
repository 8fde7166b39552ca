<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Text = "Form1"
    End Sub

    Private pnlPreview As Panel

    Private lblHex As Label
    Private lblRGB As Label
    Private lblHSV As Label

    Private lblKnownColor As Label

    Private txtHexInput As TextBox
    Private btnGenerate As Button

    Private cmbHarmony As ComboBox
    Private pnlPalette As FlowLayoutPanel

    Private trkR As TrackBar
    Private trkG As TrackBar
    Private trkB As TrackBar

    Private lblR As Label
    Private lblG As Label
    Private lblB As Label

    Private btnCopy As Button
    Private btnRandom As Button

End Class
