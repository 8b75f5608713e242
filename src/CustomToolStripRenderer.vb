''' <summary>
''' Draws the tool strips without a background, so the glass frame behind them shows through.
''' </summary>
Friend Class CustomToolStripRenderer
    Inherits ToolStripProfessionalRenderer

    Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)
        e.Graphics.Clear(Color.Transparent)
    End Sub

    Protected Overrides Sub OnRenderToolStripBorder(ByVal e As ToolStripRenderEventArgs)
    End Sub

End Class
