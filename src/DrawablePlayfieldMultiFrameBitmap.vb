''' <summary>
''' Extends the single-bitmap sprite with a one-based Collection of frames, starting on frame 1.
''' Setting CurrentFrameIndex stores the number and passes that frame to ChangeBitmap, so the value
''' must lie between 1 and the collection's count, and the drawn picture and its size follow the
''' frame.
''' </summary>
Public Class DrawablePlayfieldMultiFrameBitmap
    Inherits DrawablePlayfieldBitmap

    Dim m_colBitmapFrames As Collection
    Dim m_currentFrameIndex As Integer


    Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal frames As Collection, ByVal isWhiteTransparent As Boolean)
        Me.Initialize_DrawableMultiPlayfiedBitmapObject(x, y, frames, isWhiteTransparent)
    End Sub
    Protected Sub New()

    End Sub

    Protected Sub Initialize_DrawableMultiPlayfiedBitmapObject(ByVal x As Integer, ByVal y As Integer, ByVal frames As Collection, ByVal isWhiteTransparent As Boolean)
        MyBase.Initialize_DrawablePlayfieldBitmapObject(x, y, frames.Item(1), isWhiteTransparent)
        m_colBitmapFrames = frames
        m_currentFrameIndex = 1
    End Sub

    Public Property CurrentFrameIndex() As Integer

        Get
            Return m_currentFrameIndex
        End Get
        Set(ByVal Value As Integer)
            m_currentFrameIndex = Value
            ChangeBitmap(m_colBitmapFrames.Item(Value))
        End Set
    End Property

End Class
