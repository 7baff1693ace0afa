''' <summary>
''' Draws a string at the object's inherited position in one of three brush colours, and can hide
''' itself once a set span of the playfield's tick count has passed. A timed ShowText records the
''' owning PlayFieldManager's GetLastTickCount. Each DrawMe then compares the current tick count
''' with that value, and after the span it clears Visible and draws nothing until ShowText is called
''' again. AddTextToPlayfieldDrawList hands the object to that manager's draw list.
''' </summary>
Public Class DrawablePlayFieldText
    Inherits DrawablePlayfieldObject

    Enum Textcolours
        Blackpen
        RedPen
        YellowPen
    End Enum


    ''' <summary>
    ''' The string drawn; set by the constructor and replaced by either ShowText overload.
    ''' </summary>
    Private m_TextToDraw As String
    ''' <summary>
    ''' Manager that supplies the tick count for timed display and owns the draw list this object
    ''' joins.
    ''' </summary>
    Dim m_world_I_Inhabit As PlayFieldManager

    Dim m_TextVisible As Boolean

    Public Property Visible() As Boolean
        Get
            Return m_TextVisible
        End Get
        Set(ByVal Visible As Boolean)
            m_TextVisible = Visible

        End Set
    End Property

    Public Overrides Sub SetPosition(ByVal x As Integer, ByVal y As Integer)
        MyBase.SetPosition(x, y)
    End Sub

    ''' <summary>
    ''' Chooses the brush in DrawMe; a value outside the three enum members draws nothing.
    ''' </summary>
    Dim m_textcolour As Textcolours = Textcolours.Blackpen

    Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal TextToDraw As String _
        , ByVal world_I_Inhabit As PlayFieldManager)

        MyBase.New(x, y)

        m_TextToDraw = TextToDraw
        m_world_I_Inhabit = world_I_Inhabit
        m_TextVisible = True

    End Sub


    ''' <summary>
    ''' Also turns timed display off, so the text stays up until Visible is set False.
    ''' </summary>
    Public Sub AddTextToPlayfieldDrawList()
        Me.m_world_I_Inhabit.addObjectToDrawList(Me)
        m_isTextDisplayTimeBased = False

    End Sub

    ''' <summary>
    ''' Untimed display; visibility is forced back on even if an earlier timed display had hidden
    ''' it.
    ''' </summary>
    Public Sub ShowText(ByVal textToShow As String)
        m_TextToDraw = textToShow
        m_isTextDisplayTimeBased = False
        m_TextVisible = True

    End Sub


    ''' <summary>
    ''' Tick count at which a timed display began; read only while m_isTextDisplayTimeBased is True.
    ''' </summary>
    Private m_TimeTextWasPutUpForDisplay As Integer
    Private m_DurrationToDisplayText As Integer
    Private m_isTextDisplayTimeBased As Boolean

    ''' <summary>
    ''' Begun at tick 1000 with duration 3000, the text still draws at tick 4000 (difference 3000 is
    ''' not greater) and is hidden on the first draw at tick 4001 or later.
    ''' </summary>
    Public Sub ShowText(ByVal textToShow As String, ByVal durationToDisplayText As Integer)
        m_TextToDraw = textToShow
        m_isTextDisplayTimeBased = True
        m_TimeTextWasPutUpForDisplay = Me.m_world_I_Inhabit.GetLastTickCount
        m_DurrationToDisplayText = durationToDisplayText
        m_TextVisible = True

    End Sub



    Public Overrides Sub DrawMe(ByVal gfxDestination As System.Drawing.Graphics)

        If m_TextVisible = False Then
            Exit Sub

        End If


        ' Hiding happens only here, during drawing, so a timed text reports Visible until the next
        ' DrawMe after its time runs out; the absolute difference counts elapsed ticks in either
        ' direction.
        If m_isTextDisplayTimeBased Then
            Dim timeSinceTextWasPutUpForDisplay As Integer = Me.m_world_I_Inhabit.GetLastTickCount
            If Math.Abs(m_TimeTextWasPutUpForDisplay - timeSinceTextWasPutUpForDisplay) > Me.m_DurrationToDisplayText Then

                Me.Visible = False
                Exit Sub
            End If


        End If


        Select Case m_textcolour
            Case Textcolours.Blackpen
                gfxDestination.DrawString(m_TextToDraw, g_smallTextFont _
                    , g_blackBrush, Me.X, Me.Y)
            Case Textcolours.RedPen

            gfxDestination.DrawString(m_TextToDraw, g_smallTextFont _
                , g_redBrush, Me.X, Me.Y)
            Case Textcolours.YellowPen

                gfxDestination.DrawString(m_TextToDraw, g_smallTextFont, g_yellowBrush, Me.X, Me.Y)

        End Select


    End Sub
    Public Property TextColour() As Textcolours
        Get
            Return Me.m_textcolour
        End Get
        Set(ByVal Value As Textcolours)
            Me.m_textcolour = Value
        End Set
    End Property

End Class
