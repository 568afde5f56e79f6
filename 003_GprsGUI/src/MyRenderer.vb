''' <summary>
''' The renderer that Form1 gives its menu bar and its right-click menu.
''' </summary>
Public Class MyRenderer
    Inherits ToolStripProfessionalRenderer

End Class
