Public Class Gunshot
    Inherits DrawablePlayfieldObject
    Private m_world_I_Inhabit As PlayFieldManager
    Private m_ObjectVisible As Boolean
    Private m_StartTickcount As Integer = 0
    Private m_Spentshot As Boolean = False
    Private m_IndexInDrawableObjectsColl As String


    Public Property IndexInDrawableObjectsColl() As String
        Get

            IndexInDrawableObjectsColl = m_IndexInDrawableObjectsColl
        End Get

        Set(ByVal Value As String)

            m_IndexInDrawableObjectsColl = Value
        End Set
    End Property
    Public Property Starttickcount() As Integer
        Get
            Starttickcount = m_StartTickcount
        End Get
        Set(ByVal Value As Integer)
            m_StartTickcount = Value
        End Set
    End Property
    Public Property spentshot() As Boolean
        Get
            spentshot = m_Spentshot
        End Get
        Set(ByVal Value As Boolean)
            m_Spentshot = Value
        End Set
    End Property
    Public Property Visible() As Boolean

        Get
            Visible = m_ObjectVisible
        End Get
        Set(ByVal Value As Boolean)
            m_ObjectVisible = Value
        End Set
    End Property

    Public Sub Tickcount()
        If (m_world_I_Inhabit.GetLastTickCount - m_StartTickcount) >= 1000 Then
            m_Spentshot = True
            Me.Visible = False
            Me.CollisionDetectionEnabled = False
        End If
    End Sub
    Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal world_I_Inhabit As PlayFieldManager)
        'Overrides the base constructor for DrawablePlayfieldObject
        'calling myBase.New(x,y) sets the x,y position of the shot object 
        MyBase.New(x, y)
        m_world_I_Inhabit = world_I_Inhabit
        'Adjust the x value to account for the wind
        Dim NewX As Integer = m_world_I_Inhabit.WindSpeed.WindSpeed
        NewX += Me.X
        Me.SetPosition(NewX, y)

        Me.CollisionRectangle = New Rectangle(-5, -5, 15, 15)

        m_ObjectVisible = False
        m_Spentshot = False
    End Sub
    Public Overrides Sub DrawMe(ByVal gfxDestination As Graphics)
        'start at the x,y coordinate on the playfield specified in the constructor and
        'draw the text in a translation
        If Not m_ObjectVisible Then Exit Sub

        'just call myBase.DrawCollisionBoundry to show rectangle
        DrawCollisionBoundry(gfxDestination)

    End Sub
End Class
