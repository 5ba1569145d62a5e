''' <summary>
''' Holds a preview panel that double-buffers and fully repaints on resize, plus plain data holders
''' for a named mark rectangle with a moved flag and for a layer's grid settings and its mark list.
''' </summary>
Public Class FormOmrHelperPreviewPanel
    Inherits Panel
    Public Sub New()
        DoubleBuffered = True
        ' Resizing invalidates the whole panel, so the preview is redrawn completely.
        SetStyle(ControlStyles.ResizeRedraw, True)
    End Sub
End Class

Public Class OmrMark
    Public Name As String
    Public X, Y, W, H As Double
    Public Moved As Boolean
    Public Sub New(aName As String, aX As Double, aY As Double, aW As Double, aH As Double, Optional aMoved As Boolean = False)
        Name = aName : X = aX : Y = aY : W = aW : H = aH : Moved = aMoved
    End Sub
End Class

Public Class OmrLayer
    Public Name As String
    ''' <summary>
    ''' The default Count matches Cols times Rows, 5 by 5 giving 25.
    ''' </summary>
    Public Count As Integer = 25
    Public Cols As Integer = 5
    Public Rows As Integer = 5
    Public RowMajor As Boolean = True
    Public OriginX As Double = 20
    Public OriginY As Double = 40
    Public PitchX As Double = 25
    Public PitchY As Double = 20
    Public CellW As Double = 6
    Public CellH As Double = 6
    Public Marks As New List(Of OmrMark)
    Public Sub New(aName As String)
        Name = aName
    End Sub
End Class
