' Shared drawing resources and game settings for the playfield levels, all held in module-level
' fields. g_InitializeGlobals creates the pens, brushes, fonts and white color-key attribute, so
' it must run before anything draws with them; g_DisposeAndFreeGlobals releases them, along with
' the bird bitmaps. The sprite loaders read bitmaps from embedded resources named from
' AssemblyNanme, so that field must be set first, and they cache the result so every caller shares
' one set of bitmaps. Score and level backgrounds are read instead from files in the folder
' holding the executing assembly.
Imports System
Imports System.IO
Imports System.Reflection
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows.Forms

Module GlobalFunctions

    ''START WITH GLOBAL PENS, BRUSHES AND FONTS TO DRAW WITH
    Public g_blackPen As Pen
    Public g_greyPen As Pen
    Public g_whitePen As Pen
    Public g_greenBrush As SolidBrush
    Public g_yellowBrush As SolidBrush
    Public g_blackBrush As SolidBrush
    Public g_redBrush As SolidBrush
    Public g_boldFont As Font
    Public g_smallTextFont As Font

    ''AS IMAGE ATTRIBUTES IS A DECENT LUMP OF CODE NEEDING TO BE DONE TO REMOVE WHITE FRAMES
    ''FROM IMAGES I WILL ALWAYS ADD A DEFAULT IMAGE ATTRIBUTE
    Public g_ImageAttribute As ImageAttributes

    ''GOT TO DEFINE IT BEFORE THE OTHER BITMAPS ARE GLOBALLY DEFINED THEY CALL IT (g_ImageAttribute.SetColorKey(Color.White, Color.White)
    Public Sub g_InitializeGlobals()

        ' SetColorKey with the same low and high color treats only exact white pixels as
        ' transparent when an image is drawn through this attribute; off-white frame pixels still
        ' show.
        g_ImageAttribute = New ImageAttributes
        g_ImageAttribute.SetColorKey(Color.White, Color.White)

        g_blackPen = New Pen(Color.Black)
        g_greyPen = New Pen(Color.Gray)
        g_whitePen = New Pen(Color.White)
        g_greenBrush = New SolidBrush(Color.LightGreen)
        g_yellowBrush = New SolidBrush(Color.Yellow)
        g_blackBrush = New SolidBrush(Color.Black)
        g_redBrush = New SolidBrush(Color.Red)
        g_boldFont = New Font(FontFamily.GenericSerif, 12, FontStyle.Bold)
        g_smallTextFont = New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular)

    End Sub

    ''' <summary>
    ''' Each field is reset to Nothing after disposal, so a later g_FlyingBirdPictureCollection call
    ''' sees Bitmap1 as Nothing and reloads the bird set. The clay, gun, cloud and score bitmaps are
    ''' not touched here and stay cached.
    ''' </summary>
    Public Sub g_DisposeAndFreeGlobals()


        g_blackPen.Dispose()
        g_blackPen = Nothing

        g_greyPen.Dispose()
        g_greyPen = Nothing

        g_whitePen.Dispose()
        g_whitePen = Nothing

        g_greenBrush.Dispose()
        g_greenBrush = Nothing

        g_yellowBrush.Dispose()
        g_yellowBrush = Nothing

        g_blackBrush.Dispose()
        g_blackBrush = Nothing

        g_redBrush.Dispose()
        g_redBrush = Nothing

        g_boldFont.Dispose()
        g_boldFont = Nothing

        g_smallTextFont.Dispose()
        g_smallTextFont = Nothing

        g_ImageAttribute = Nothing

        m_FlyingBird_Bitmap1.Dispose()
        m_FlyingBird_Bitmap1 = Nothing

        m_FlyingBird_Bitmap2.Dispose()
        m_FlyingBird_Bitmap2 = Nothing

        m_FlyingBird_Bitmap3.Dispose()
        m_FlyingBird_Bitmap3 = Nothing

        m_FlyingBird_Bitmap4.Dispose()
        m_FlyingBird_Bitmap4 = Nothing

        m_colFlyingBirdBitmaps = Nothing

    End Sub

    ''DEFINE GLOABAL BITMAP FOR THIS FLIGHT OBJECT SO IT NEED ONLY BE DEFINED ONCE
    Dim m_FlyingBird_Bitmap1 As Bitmap
    Dim m_FlyingBird_Bitmap2 As Bitmap
    Dim m_FlyingBird_Bitmap3 As Bitmap
    Dim m_FlyingBird_Bitmap4 As Bitmap
    Dim m_colFlyingBirdBitmaps As Collection
    ''' <summary>
    ''' Loads the four bird frames once and returns the same Collection on every call. Callers look
    ''' frames up by key ("FlyLeft1", "FlyLeft2", "Dead", "Falling") or by 1-based position in that
    ''' order. Only Bitmap1 is tested, so the set counts as loaded once that first frame exists.
    ''' </summary>
    Public Function g_FlyingBirdPictureCollection() As Collection
        If m_FlyingBird_Bitmap1 Is Nothing Then
            ' Manifest resource names are AssemblyNanme, a dot, then the file name, so an unset or
            ' wrong AssemblyNanme means no stream is found.
            m_FlyingBird_Bitmap1 = New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(AssemblyNanme & "." & "BirdFlyingLeft1.bmp"))
            m_FlyingBird_Bitmap2 = New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(AssemblyNanme & "." & "BirdFlyingLeft2.bmp"))
            m_FlyingBird_Bitmap3 = New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(AssemblyNanme & "." & "BirdFlyingDead1.bmp"))
            m_FlyingBird_Bitmap4 = New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(AssemblyNanme & "." & "BirdFlyingDead2.bmp"))
            m_colFlyingBirdBitmaps = New Collection
            m_colFlyingBirdBitmaps.Add(m_FlyingBird_Bitmap1, "FlyLeft1")
            m_colFlyingBirdBitmaps.Add(m_FlyingBird_Bitmap2, "FlyLeft2")
            m_colFlyingBirdBitmaps.Add(m_FlyingBird_Bitmap3, "Dead")
            m_colFlyingBirdBitmaps.Add(m_FlyingBird_Bitmap4, "Falling")
        End If

        Return m_colFlyingBirdBitmaps
    End Function

    Dim m_ScoreBackground_Bitmap As Bitmap
    ''' <summary>
    ''' Loads ScoreBackGround.jpg from the assembly's folder on first success and caches it. Any
    ''' failure is swallowed and Nothing is returned; because the field stays Nothing, the next call
    ''' tries the file again.
    ''' </summary>
    Public Function g_m_ScoreBackground() As Bitmap
        Dim MyInstance_Path As String
        Try
            ''GET A VALID PATH FOR FILES THAT ARE DIFFERENT PER PRODUCT HENCE INSTANCE_PATH
            If MyInstance_Path = "" Then
                ' The bitmap is opened natively, so the folder is joined with the system's own separator.
                MyInstance_Path = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & System.IO.Path.DirectorySeparatorChar
            End If

            ' MyInstance_Path is a fresh local on every call, so the path is rebuilt each time and
            ' only the bitmap is cached.
            If m_ScoreBackground_Bitmap Is Nothing Then
                m_ScoreBackground_Bitmap = New Bitmap(MyInstance_Path & "ScoreBackGround.jpg")
            End If
        Catch ex As Exception

        End Try

        Return m_ScoreBackground_Bitmap
    End Function

    ''DEFINE GLOABAL BITMAP FOR THIS FLIGHT OBJECT SO IT NEED ONLY BE DEFINED ONCE
    Dim m_ClayPigeon_Bitmap1 As Bitmap
    Dim m_ClayPigeon_Bitmap2 As Bitmap
    Dim m_ClayPigeon_Bitmap3 As Bitmap
    Dim m_colClayPigeonBitmaps As Collection
    ''' <summary>
    ''' Same once-only loading as the bird set, but the guard tests the Collection itself; keys run
    ''' "ClayPigeon1" to "ClayPigeon3".
    ''' </summary>
    Public Function g_ClayPigeonPictureCollection() As Collection
        If m_colClayPigeonBitmaps Is Nothing Then
            m_ClayPigeon_Bitmap1 = New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(AssemblyNanme & "." & "ClayPigeon1.bmp"))
            m_ClayPigeon_Bitmap2 = New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(AssemblyNanme & "." & "ClayPigeon2.bmp"))
            m_ClayPigeon_Bitmap3 = New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(AssemblyNanme & "." & "ClayPigeon3.bmp"))
            m_colClayPigeonBitmaps = New Collection
            m_colClayPigeonBitmaps.Add(m_ClayPigeon_Bitmap1, "ClayPigeon1")
            m_colClayPigeonBitmaps.Add(m_ClayPigeon_Bitmap2, "ClayPigeon2")
            m_colClayPigeonBitmaps.Add(m_ClayPigeon_Bitmap3, "ClayPigeon3")
        End If

        Return m_colClayPigeonBitmaps
    End Function

    ''DEFINE GLOABAL BITMAP FOR THIS FLIGHT OBJECT SO IT NEED ONLY BE DEFINED ONCE
    Dim m_Gun_Bitmap1 As Bitmap
    Dim m_Gun_Bitmap2 As Bitmap
    Dim m_Gun_Bitmap3 As Bitmap
    Dim m_Gun_Bitmap4 As Bitmap
    Dim m_colGunBitmaps As Collection
    ''' <summary>
    ''' Gun frames are keyed "Gun1" to "Gun4", with Gun2 to Gun4 holding the three reload images in
    ''' order.
    ''' </summary>
    Public Function g_GunPictureCollection() As Collection
        If m_colGunBitmaps Is Nothing Then
            m_Gun_Bitmap1 = New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(AssemblyNanme & "." & "Gun1.bmp"))
            m_Gun_Bitmap2 = New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(AssemblyNanme & "." & "GunReload1.bmp"))
            m_Gun_Bitmap3 = New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(AssemblyNanme & "." & "GunReload2.bmp"))
            m_Gun_Bitmap4 = New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(AssemblyNanme & "." & "GunReload3.bmp"))
            m_colGunBitmaps = New Collection
            m_colGunBitmaps.Add(m_Gun_Bitmap1, "Gun1")
            m_colGunBitmaps.Add(m_Gun_Bitmap2, "Gun2")
            m_colGunBitmaps.Add(m_Gun_Bitmap3, "Gun3")
            m_colGunBitmaps.Add(m_Gun_Bitmap4, "Gun4")
        End If

        Return m_colGunBitmaps
    End Function

    ''' <summary>
    ''' Unlike the sprite sets, this builds a new Bitmap from the resource stream on every call, so
    ''' the caller owns it and should dispose it. Only indexes 1 to 3 load an image; any other value
    ''' falls through the Select and returns Nothing.
    ''' </summary>
    Public Function FireGunimage(ByVal index As Integer) As Bitmap
        Dim temBitmap As Bitmap
        Select Case index
            Case 1
                temBitmap = New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(AssemblyNanme & "." & "Bang1.bmp"))
            Case 2
                temBitmap = New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(AssemblyNanme & "." & "Bang2.bmp"))
            Case 3
                temBitmap = New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(AssemblyNanme & "." & "Bang3.bmp"))

        End Select

        FireGunimage = temBitmap
    End Function

    Dim m_Cloud_Bitmap As Bitmap
    ''' <summary>
    ''' Loads the cloud image once; a load failure is swallowed and returns Nothing, and it is
    ''' retried on the next call.
    ''' </summary>
    Public Function g_m_Cloud() As Bitmap
        Try
            If m_Cloud_Bitmap Is Nothing Then
                m_Cloud_Bitmap = New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(AssemblyNanme & "." & "Cloud.bmp"))
            End If
        Catch ex As Exception

        End Try

        Return m_Cloud_Bitmap
    End Function

    ''' <summary>
    ''' Prefix for every embedded resource name used above; it must be assigned before any sprite
    ''' loader runs.
    ''' </summary>
    Public AssemblyNanme As String

#Region " ENVIRON "
    Private m_path As String
    ''' <summary>
    ''' The Get lazily fills in the folder of the executing assembly. Assigning an empty string
    ''' makes the next Get compute it again, because the test compares against "" (an unset Nothing
    ''' string also compares equal to "").
    ''' </summary>
    Public Property Path() As String
        Get
            ''If empty get it and save it for work recall
            If m_path = "" Then
                m_path = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
            End If

            Return m_path
        End Get
        Set(ByVal newPath As String)
            m_path = newPath
        End Set
    End Property
#End Region


    Dim m_Runningtotal As Int32
    ''' <summary>
    ''' The level classes add No_Of_Hits to this on every GameStateChanged event, so the total grows
    ''' once per state change, not once per level.
    ''' </summary>
    Public Property Runningtotal() As Int32
        Get
            Runningtotal = m_Runningtotal
        End Get
        Set(ByVal Value As Int32)
            m_Runningtotal = Value
        End Set
    End Property


#Region " keyCode Overrides"
    Public CurrentKeyCode As String = "Keycode Not Set"
    Public EnterClicks As Integer = 1
    Public ShowGunsight As Boolean = True
    ''' <summary>
    ''' Defaults of 1 and False apply until something assigns these properties.
    ''' </summary>
    Private m_ScrollMouseValues As Integer = 1
    Private m_GunAutoLoad As Boolean = False

    Property GunAutoload() As Boolean
        Get
            Return m_GunAutoLoad
        End Get
        Set(ByVal Value As Boolean)
            m_GunAutoLoad = Value
        End Set
    End Property


    Property ScrollMouseValues() As Integer
        Get
            Return m_ScrollMouseValues
        End Get
        Set(ByVal Value As Integer)
            m_ScrollMouseValues = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Builds a new Bitmap from a file beside the assembly on each call; nothing is cached, and the
    ''' level that calls it keeps the result. Index 1 to 6 picks backgroundimage1 to
    ''' backgroundimage6; any other value, such as level 7 or 0, falls back to backgroundimage2.bmp.
    ''' </summary>
    Function Get_Background(ByVal index As Integer) As Bitmap
        Dim strImage As String
        Dim myReturnBitmap As Bitmap
        Dim MyInstance_Path As String

        ' MyInstance_Path is always empty here, so the folder plus the platform separator is
        ' always built.
        If MyInstance_Path = "" Then
            MyInstance_Path = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & System.IO.Path.DirectorySeparatorChar
        End If

        Try

            Select Case (index)
                Case 1
                    strImage = "backgroundimage1.bmp"
                Case 2
                    strImage = "backgroundimage2.bmp"
                Case 3
                    strImage = "backgroundimage3.bmp"
                Case 4
                    strImage = "backgroundimage4.bmp"
                Case 5
                    strImage = "backgroundimage5.bmp"
                Case 6
                    strImage = "backgroundimage6.bmp"
                Case Else
                    strImage = "backgroundimage2.bmp"
            End Select

            ' A missing or unreadable file raises an exception that is swallowed, so Nothing is
            ' returned. A Bitmap opened from a file keeps that file locked until the Bitmap is
            ' disposed.
            myReturnBitmap = New Bitmap(MyInstance_Path & strImage)

        Catch ex As Exception

        End Try

        Return myReturnBitmap
    End Function

End Module
