Namespace Controlli.Renderer

    ''' <summary>
    ''' Renderer delle ToolStrip in stile Office 2007: sfondo a gradiente azzurro e testo blu.
    ''' </summary>
    Public Class Office2007Renderer
        Inherits ToolStripProfessionalRenderer

        ''' <summary>
        ''' Colori dello sfondo delle ToolStrip.
        ''' </summary>
        Public Class ToolstripColors
            Public Property BackgroundTop As Color = Color.FromArgb(227, 239, 255)
            Public Property BackgroundBottom As Color = Color.FromArgb(173, 209, 255)
        End Class

        Public ReadOnly Property Toolstrip As New ToolstripColors

        ''' <summary>
        ''' Con AlterColor il renderer scrive il testo delle voci abilitate in OverrideColor.
        ''' </summary>
        Public Property AlterColor As Boolean = True
        Public ReadOnly Property OverrideColor As Color = Color.FromArgb(21, 66, 139)

        Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)
            Dim r As Rectangle = e.AffectedBounds
            If TypeOf e.ToolStrip Is ToolStripDropDown OrElse r.Width <= 0 OrElse r.Height <= 0 Then
                MyBase.OnRenderToolStripBackground(e)
                Exit Sub
            End If
            Using b As New Drawing2D.LinearGradientBrush(r, Toolstrip.BackgroundTop, Toolstrip.BackgroundBottom, 90.0F)
                e.Graphics.FillRectangle(b, r)
            End Using
        End Sub

        Protected Overrides Sub OnRenderItemText(ByVal e As ToolStripItemTextRenderEventArgs)
            If AlterColor AndAlso e.Item.Enabled Then e.TextColor = OverrideColor
            MyBase.OnRenderItemText(e)
        End Sub

    End Class

End Namespace
