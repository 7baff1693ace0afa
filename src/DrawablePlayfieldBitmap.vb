' Draws one bitmap at a position kept in the base object's m_xPosition and m_yPosition fields. An
' initializer records the position, the bitmap, its width and height, and whether white is drawn
' transparent. ChangeBitmap swaps the picture and its stored size. DrawMe paints it either through
' the shared image attributes into a rectangle of the stored size, or directly at its natural
' size.
Imports System
Imports System.Drawing

Public Class DrawablePlayfieldBitmap
    Inherits DrawablePlayfieldObject

    Dim m_imageBitmap As Bitmap
    Dim m_destinationRectangle As Rectangle
    ''' <summary>
    ''' Stored width and height of the current bitmap, readable by subclasses; DrawMe uses them as
    ''' both the destination and the source size.
    ''' </summary>
    Protected m_dxBitmap As Integer
    Protected m_dyBitmap As Integer
    Private m_makeWhiteTransparent As Boolean
    Private m_ScoreFromLastLevel As Integer

    Public Sub ChangeBitmap(ByVal newBitmap As Bitmap)
        m_imageBitmap = newBitmap
        Dim m_dxBitmap_temp As Integer = newBitmap.Width
        Dim m_dyBitmap_temp As Integer = newBitmap.Height
        ' After this step, the stored size always equals the new bitmap's size, so the next DrawMe
        ' uses the new dimensions.
        If m_dxBitmap_temp <> m_dxBitmap Or m_dyBitmap_temp <> m_dyBitmap Then
            m_dxBitmap = m_dxBitmap_temp
            m_dyBitmap = m_dyBitmap_temp
        End If
    End Sub

    Public Overrides Property X() As Integer

        Get
            Return m_xPosition
        End Get
        Set(ByVal Value As Integer)
            m_xPosition = Value

        End Set
    End Property

    Public Overrides Property Y() As Integer

        Get
            Return m_yPosition
        End Get
        Set(ByVal Value As Integer)
            m_yPosition = Value

        End Set
    End Property


    Public Overrides Sub SetPosition(ByVal x As Integer, ByVal y As Integer)
        MyBase.SetPosition(x, y)

    End Sub

    Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal imageBitmap As Bitmap, ByVal isWhiteTransparent As Boolean)

        MyBase.New(0, 0)
        ' A virtual call, so a subclass override of the initializer runs instead of the one here.
        Me.Initialize_DrawablePlayfieldBitmapObject(x, y, imageBitmap, isWhiteTransparent)
    End Sub

    ''' <summary>
    ''' Leaves the bitmap unset, so a subclass using this constructor has to run an initializer
    ''' before DrawMe is called.
    ''' </summary>
    Protected Sub New()

        MyBase.New(0, 0)


    End Sub

    Protected Overridable Sub Initialize_DrawablePlayfieldBitmapObject(ByVal x As Integer, ByVal y As Integer, ByVal imageBitmap As Bitmap, ByVal isWhiteTransparent As Boolean)

        m_xPosition = x
        m_yPosition = y
        m_imageBitmap = imageBitmap
        m_dxBitmap = imageBitmap.Width
        m_dyBitmap = imageBitmap.Height
        m_makeWhiteTransparent = isWhiteTransparent
        m_destinationRectangle = New Rectangle
    End Sub

    Public Overrides Sub DrawMe(ByVal gfxDestination As Graphics)

        m_destinationRectangle.X = m_xPosition
        m_destinationRectangle.Y = m_yPosition
        m_destinationRectangle.Width = m_dxBitmap
        m_destinationRectangle.Height = m_dyBitmap

        'Use the ImageAttribute object that contains the transparent color.
        If m_makeWhiteTransparent Then
            ' Source and destination share the stored size, so the picture is copied 1:1 and only
            ' the attributes change how it looks.
            gfxDestination.DrawImage( _
                  m_imageBitmap, _
                  m_destinationRectangle, _
                  0, _
                  0, _
                  m_dxBitmap, _
                  m_dyBitmap, _
                  GraphicsUnit.Pixel, _
                  GlobalFunctions.g_ImageAttribute)

        Else
            ' Draws at the bitmap's own size, ignoring the stored width and height.
            gfxDestination.DrawImage(m_imageBitmap, m_xPosition, m_yPosition)
        End If
    End Sub

End Class
