Namespace App.Controls
Class DoubleBufferedGrid
    Inherits DataGridView
    Public Sub New()
        ' Enables off-screen buffered painting so grid redraws flicker less.
        MyBase.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
    End Sub

End Class
End Namespace
