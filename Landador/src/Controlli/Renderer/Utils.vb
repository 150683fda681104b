Namespace Controlli.Renderer

    ''' <summary>
    ''' Applies the application's ToolStrip look across the whole program.
    ''' </summary>
    Public Class Utils

        Public Enum RendererType
            Office_2007
        End Enum

        ''' <summary>
        ''' Imposta il renderer globale delle ToolStrip (ToolStripManager.Renderer).
        ''' </summary>
        Public Shared Sub SetManagerRenderer(ByVal type As RendererType)
            ' Any value not listed leaves the current global renderer unchanged.
            Select Case type
                Case RendererType.Office_2007
                    ' The renderer is global: it affects every ToolStrip that draws through
                    ' ToolStripManager.
                    ToolStripManager.Renderer = New Office2007Renderer
            End Select
        End Sub

    End Class

End Namespace
