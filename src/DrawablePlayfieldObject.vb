' Base for objects placed on the playfield: it holds a position, an optional collision rectangle
' stored as an offset from that position, and a default drawing as a small ellipse. Assigning
' CollisionRectangle also turns collision detection on. DetectCollision returns False unless both
' objects have detection enabled, shifts each rectangle by its object's position, tests the four
' edges for separation, and on overlap passes back the intersection through its ByRef argument.
' DrawMe, SetPosition, X and Y are Overridable for subclasses such as the text object.
Imports System.Drawing

Public Class DrawablePlayfieldObject
    ''' <summary>
    ''' Held as Long, while X, Y and SetPosition work in Integer; drawing and collision code convert
    ''' back to Integer.
    ''' </summary>
    Protected m_xPosition As Long
    Protected m_yPosition As Long

    ''' <summary>
    ''' Size in pixels of the ellipse drawn by the default DrawMe.
    ''' </summary>
    Private Const IMAGE_WIDTH As Integer = 6
    Private Const IMAGE_HEIGHT As Integer = 6

    ''' <summary>
    ''' Relative to the object's position, not playfield coordinates: Left 2 and Top 3 on an object
    ''' at (100, 50) put the box's corner at (102, 53).
    ''' </summary>
    Protected m_collisionRectangle As Rectangle
    ''' <summary>
    ''' Off until CollisionRectangle is assigned or this is set True; while off, DetectCollision
    ''' returns False whichever side this object is on.
    ''' </summary>
    Protected m_collisionDetectionEnabled As Boolean

    Public Property CollisionRectangle() As Rectangle
        Get
            Return Me.m_collisionRectangle
        End Get
        Set(ByVal RectangleValue As Rectangle)
            Me.m_collisionRectangle = RectangleValue
            Me.m_collisionDetectionEnabled = True

        End Set
    End Property

    Public Property CollisionDetectionEnabled() As Boolean
        Get
            Return Me.m_collisionDetectionEnabled
        End Get
        Set(ByVal Value As Boolean)
            Me.m_collisionDetectionEnabled = Value

        End Set
    End Property


    ''' <summary>
    ''' Outlines the collision box where DetectCollision sees it, shifted by the object's position.
    ''' </summary>
    Public Sub DrawCollisionBoundry(ByVal gfx As Graphics)

        gfx.DrawRectangle(g_blackPen, CInt(m_xPosition + m_collisionRectangle.Left), _
                                   CInt(m_yPosition + m_collisionRectangle.Top), _
                                   m_collisionRectangle.Width, m_collisionRectangle.Height)


    End Sub

    ''' <summary>
    ''' Returns True and writes the overlap into collisionRectangle only when the boxes meet; on
    ''' False the ByRef argument is left as it was.
    ''' </summary>
    Public Function DetectCollision(ByVal otherObject As DrawablePlayfieldObject, _
            ByRef collisionRectangle As Rectangle) As Boolean

        If Me.m_collisionDetectionEnabled = False Then
            Return False
        End If

        If otherObject.CollisionDetectionEnabled = False Then
            Return False
        End If

        '' calculate left, right top and bottom of rectangles

        Dim leftOfRect1 As Integer
        Dim rightOfRect1 As Integer
        Dim topOfRect1 As Integer
        Dim bottomOfRect1 As Integer

        leftOfRect1 = Me.m_xPosition + Me.m_collisionRectangle.Left
        topOfRect1 = Me.m_yPosition + Me.m_collisionRectangle.Top
        rightOfRect1 = leftOfRect1 + Me.m_collisionRectangle.Width
        bottomOfRect1 = topOfRect1 + Me.m_collisionRectangle.Height


        ' The other object's position is read through X and Y, so an override of those properties
        ' moves where its box is taken to be.
        Dim collrect As Rectangle = otherObject.CollisionRectangle

        Dim leftOfRect2 As Integer
        Dim rightOfRect2 As Integer
        Dim topOfRect2 As Integer
        Dim bottomOfRect2 As Integer

        leftOfRect2 = otherObject.X + collrect.Left
        topOfRect2 = otherObject.Y + collrect.Top
        rightOfRect2 = leftOfRect2 + collrect.Width
        bottomOfRect2 = topOfRect2 + collrect.Height

        ' ok, we have two sets of corners

        ' test for overlap on four known axis, and if one knobby, assume no collision

        If leftOfRect1 > rightOfRect2 Then
            Return False
        End If

        If topOfRect1 > bottomOfRect2 Then
            Return False
        End If

        If leftOfRect2 > rightOfRect1 Then
            Return False
        End If

        If topOfRect2 > bottomOfRect1 Then
            Return False
        End If

        ' If we got to here, there is a colision

        Dim leftOfIntersectionRectangle As Integer
        Dim topOfIntersectionRectangle As Integer
        Dim rightOfIntersectionRectangle As Integer
        Dim bottomOfIntersectionRectangle As Integer


        ' The intersection takes the larger left and top and the smaller right and bottom: boxes
        ' spanning x 0 to 10 and 6 to 20 overlap on 6 to 10, width 4. The separation tests use
        ' strict greater-than, so boxes that only touch, such as x 0 to 10 and 10 to 20, also
        ' reach here, with width 0.
        If leftOfRect1 > leftOfRect2 Then

            leftOfIntersectionRectangle = leftOfRect1
        Else

            leftOfIntersectionRectangle = leftOfRect2
        End If

        If topOfRect1 > topOfRect2 Then

            topOfIntersectionRectangle = topOfRect1
        Else

            topOfIntersectionRectangle = topOfRect2
        End If

        If rightOfRect1 < rightOfRect2 Then

            rightOfIntersectionRectangle = rightOfRect1
        Else

            rightOfIntersectionRectangle = rightOfRect2
        End If


        If bottomOfRect1 < bottomOfRect2 Then

            bottomOfIntersectionRectangle = bottomOfRect1
        Else

            bottomOfIntersectionRectangle = bottomOfRect2
        End If


        ' Width and height cannot be negative here, since the separation tests above rule out a
        ' right edge left of the other left edge.
        collisionRectangle = New Rectangle(leftOfIntersectionRectangle _
            , topOfIntersectionRectangle _
            , rightOfIntersectionRectangle - leftOfIntersectionRectangle _
            , bottomOfIntersectionRectangle - topOfIntersectionRectangle)

        Return True

    End Function


    ''' <summary>
    ''' The collision box moves along with the object because it is stored as an offset.
    ''' </summary>
    Public Overridable Sub SetPosition(ByVal x As Integer, ByVal y As Integer)
        m_xPosition = x
        m_yPosition = y
    End Sub

    Public Overridable Property X() As Integer

        Set(ByVal Value As Integer)
            m_xPosition = Value
        End Set

        Get
            Return m_xPosition
        End Get
    End Property


#Region "PUBLIC PROPERTIES"

    Public Overridable Property Y() As Integer
        Set(ByVal Value As Integer)
            m_yPosition = Value
        End Set

        Get
            Return m_yPosition
        End Get

    End Property

    ''' <summary>
    ''' Default look: a 6 by 6 ellipse outline with its top-left corner at the position.
    ''' </summary>
    Public Overridable Sub DrawMe(ByVal gfxDestination As Graphics)

        gfxDestination.DrawEllipse(g_blackPen, _
                CInt(m_xPosition), _
                CInt(m_yPosition), _
                DrawablePlayfieldObject.IMAGE_WIDTH, _
            DrawablePlayfieldObject.IMAGE_HEIGHT)

    End Sub

    ''' <summary>
    ''' Position only; collision detection starts off and the collision rectangle starts empty.
    ''' </summary>
    Public Sub New(ByVal x As Integer, ByVal y As Integer)
        m_xPosition = x
        m_yPosition = y

    End Sub
#End Region
End Class
