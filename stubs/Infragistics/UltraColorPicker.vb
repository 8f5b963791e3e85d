' Stand-in for the Infragistics WinForms library (Infragistics.Win): only the DPI setting and
' the UltraColorPicker members that IxlaNix's dlgLevels and dlgSettings use.
Namespace Infragistics.Win
    Public Enum InfragisticsDpiAwareness
        Unaware
        SystemAware
        PerMonitor
        PerMonitorV2
    End Enum

    Public NotInheritable Class DpiUtilities
        Public Shared Property MaxInfragisticsDpiAwareness As InfragisticsDpiAwareness
    End Class
End Namespace

Namespace Infragistics.Win.UltraWinEditors
    ''' <summary>Shows a colour swatch and a text; a click picks a colour with a ColorDialog.</summary>
    Public Class UltraColorPicker
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        Private m_Color As Color = Color.Empty
        Public Event ColorChanged As EventHandler

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
            BackColor = SystemColors.Window
            Size = New Size(120, 21)
        End Sub

        Public Property Color As Color
            Get
                Return m_Color
            End Get
            Set(value As Color)
                Dim changed As Boolean = (value.ToArgb() <> m_Color.ToArgb())
                m_Color = value
                Text = value.Name
                Invalidate()
                If changed Then RaiseEvent ColorChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        ''' <summary>
        ''' In this stub a click opens the standard Windows ColorDialog. Infragistics'
        ''' UltraColorPicker instead drops down its own colour palette.
        ''' </summary>
        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            Using dlg As New ColorDialog()
                dlg.Color = m_Color
                dlg.FullOpen = True
                If dlg.ShowDialog(FindForm()) = DialogResult.OK Then Color = dlg.Color
            End Using
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            Dim s As Integer = Math.Max(ClientSize.Height - 6, 1)
            Dim sw As New Rectangle(3, 3, s * 3 \ 2, s)
            Using b As New SolidBrush(m_Color)
                g.FillRectangle(b, sw)
            End Using
            g.DrawRectangle(Pens.Black, sw)
            Dim tr As New Rectangle(sw.Right + 4, 0, Math.Max(ClientSize.Width - sw.Right - 4, 0), ClientSize.Height)
            TextRenderer.DrawText(g, Text, Font, tr, ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
            ControlPaint.DrawBorder3D(g, ClientRectangle, Border3DStyle.SunkenOuter)
        End Sub

        ' Nothing is deferred during designer initialisation.
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
