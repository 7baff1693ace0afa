' Represents the player's double-barrelled shotgun as a multi-frame sprite that draws itself with
' a sight above it and either fires or steps through a reload animation. Move centres the drawing
' rectangle on the sprite position, DrawMe draws the current frame and the sight, and FireGun uses
' the sight rectangle left by the last DrawMe to place a new Gunshot, which it hands to the
' PlayFieldManager as Gunshot1. Each firing spends a shot unless autoload is on. At zero shots,
' further FireGun calls advance the reload frames, and the fourth call refills the count from the
' magazine size.
Imports System.Drawing
Imports System
Public Class ClssGun
    Inherits DrawablePlayfieldMultiFrameBitmap
    Public Event Gunfired()

    Dim Barrel1loaded As Boolean
    Dim Barrel2loaded As Boolean
    Private AngleofBarrel As Integer
    Private m_world_I_Inhabit As PlayFieldManager

    Dim Gunbitmap As Bitmap
    Private m_destinationRectangle As Rectangle

    Private GunimagesCol As Collection
    Dim Gunm_dxBitmap As Integer
    Dim Gunm_dyBitmap As Integer

    'We are going to store it as a Rectangle structure.
    Dim GunSight As Rectangle

    ''' <summary>
    ''' Shots remaining before a reload is needed; FireGun fires only while this is above zero.
    ''' </summary>
    Private m_NoOfshotsleft As Integer = 2
    ''' <summary>
    ''' Magazine size, copied back into the shot count when the reload animation completes.
    ''' </summary>
    Dim m_GunMagazine As Integer = 2

    Public m_GunShot As Gunshot


    Dim Sounds As New ClsSound
    ''' <summary>
    ''' Frame numbers in the one-based gun picture collection.
    ''' </summary>
    Private Enum GunImagesIndexes As Integer
        DoubleBarrel = 1
        Reload1 = 2
        reload2 = 3
        reload3 = 4
        Fire = 5
    End Enum
    Property Gunshot() As Gunshot
        Get
            ' Built lazily at (0,0), so reading the property never returns Nothing before the
            ' first shot.
            If IsNothing(m_GunShot) Then
                m_GunShot = New Gunshot(0, 0, m_world_I_Inhabit)
            End If
            Return m_GunShot
        End Get
        Set(ByVal Value As Gunshot)
            m_GunShot = Value
        End Set
    End Property

    Public Property NoOfshotsLeft() As Integer
        Get
            Return m_NoOfshotsleft
        End Get
        Set(ByVal Value As Integer)
            m_NoOfshotsleft = Value
        End Set
    End Property

    Public Sub New(ByVal startx As Integer, ByVal starty As Integer, ByVal world_I_Inhabit As PlayFieldManager, Optional ByVal NoofShots As Integer = 2)

        GunimagesCol = GlobalFunctions.g_GunPictureCollection()
        m_world_I_Inhabit = world_I_Inhabit
        ' The multi-frame initializer reaches the plain-bitmap initializer through MyBase, which
        ' bypasses this class's empty override, so position and size are still set from frame 1.
        Initialize_DrawableMultiPlayfiedBitmapObject(startx, starty, GunimagesCol, True)
        Me.CurrentFrameIndex = GunImagesIndexes.DoubleBarrel
        ' Gives Move a bitmap size to centre with before DrawMe has run for the first time.
        Gunbitmap = CType(GunimagesCol.Item(1), Bitmap) 'initialize to default
        m_GunMagazine = NoofShots
        Me.NoOfshotsLeft = NoofShots

    End Sub
    Public Sub Move()
        m_destinationRectangle.X = MyBase.X

        m_destinationRectangle.Y = MyBase.Y

        ' Gunbitmap is the frame last drawn, so its size sets the offset that centres the picture
        ' on the base position; Y 100 with a 45-high frame gives 77.5, which VB rounds to the even
        ' value 78.
        m_destinationRectangle.Y = (MyBase.Y - (Gunbitmap.Height / 2))
        m_destinationRectangle.X = (MyBase.X - (Gunbitmap.Width / 2))

    End Sub

    Public Overrides Sub DrawMe(ByVal gfxDestination As Graphics)

        'Setup the boundary rectangles for drawing into the destination graphics container.

        Gunbitmap = CType(GunimagesCol.Item(Me.CurrentFrameIndex), Bitmap)

        m_destinationRectangle.Height = Gunbitmap.Height
        m_destinationRectangle.Width = Gunbitmap.Width

        gfxDestination.DrawImage( _
        Gunbitmap, _
        m_destinationRectangle, _
        0, _
        0, _
        Gunbitmap.Width, _
        Gunbitmap.Height, _
        GraphicsUnit.Pixel, _
        GlobalFunctions.g_ImageAttribute)


        Dim pen As New Pen(Color.Blue)
        'Draw cross hair at the gun's position in desired global color.
        GunSight.X = m_destinationRectangle.X + (Gunbitmap.Width / 2)
        GunSight.Y = m_destinationRectangle.Y - (Gunbitmap.Height / 2)

        GunSight.Width = 20
        GunSight.Height = 20
        If GlobalFunctions.ShowGunsight = True Then
            gfxDestination.DrawEllipse(pen, GunSight)
            ' The crosshair lines run 5 pixels past each side of the circle and cross at its
            ' middle, which is the point FireGun aims at.
            gfxDestination.DrawLine(pen, GunSight.X - 5, Convert.ToInt64(GunSight.Y + (GunSight.Height / 2)), (Convert.ToInt64(GunSight.X + GunSight.Width) + 5), Convert.ToInt64(GunSight.Y + (GunSight.Height / 2)))

            gfxDestination.DrawLine(pen, Convert.ToInt64(GunSight.X + (GunSight.Width / 2)), GunSight.Y - 5, Convert.ToInt64(GunSight.X + (GunSight.Width / 2)), (GunSight.Y + GunSight.Height) + 5)
        End If
        pen.Dispose()
        If Me.CurrentFrameIndex = GunImagesIndexes.Fire Then Me.CurrentFrameIndex = GunImagesIndexes.DoubleBarrel 'fire only one gun at a time so reset to 1.

    End Sub

    Public Sub FireGun(ByVal gfx As Graphics)
        'Animate the barrel of the gun each time in a loop.
        If m_NoOfshotsleft > 0 Then
            Dim tmpGunbitmap As Bitmap = GlobalFunctions.FireGunimage(1)

            Dim GunShotRect As Rectangle
            GunShotRect.X = m_destinationRectangle.X + (tmpGunbitmap.Width / 2)
            ' The muzzle image sits half its width right of the gun's left edge and 0.8 of its
            ' height above the gun's top; a top of 200 with a 50-high image puts it at 160.
            GunShotRect.Y = m_destinationRectangle.Y - (tmpGunbitmap.Height * 0.8)

            GunShotRect.Width = tmpGunbitmap.Width
            GunShotRect.Height = tmpGunbitmap.Height
            'When drawing the ammunition, use the ImageAttributes object.
            gfx.DrawImage(tmpGunbitmap, _
            GunShotRect, _
            0, _
            0, _
            tmpGunbitmap.Width, _
            tmpGunbitmap.Height, _
            GraphicsUnit.Pixel, _
            GlobalFunctions.g_ImageAttribute)

            Sounds.Play("Gun.wav")
            ' The shot lands at the centre of GunSight as last set by DrawMe, so DrawMe must run
            ' before firing; before any draw, GunSight is empty and the shot goes to (0,0).
            m_GunShot = New Gunshot(GunSight.X + (GunSight.Width / 2), GunSight.Y + (GunSight.Height / 2), m_world_I_Inhabit)


            ' The world's last tick count becomes the shot's start time, and assigning Gunshot1
            ' replaces whatever shot the world held before.
            m_GunShot.Starttickcount = m_world_I_Inhabit.GetLastTickCount
            m_GunShot.Visible = False
            m_world_I_Inhabit.Gunshot1 = m_GunShot
            ' With autoload on, the count never drops, so the reload branch is never entered.
            If GlobalFunctions.GunAutoload = False Then m_NoOfshotsleft = m_NoOfshotsleft - 1
            ' Moves the base position only; the drawing rectangle follows on the next Move call.
            Me.Y = Me.Y - 10 'give the gun some recoil effect
            RaiseEvent Gunfired()
        Else
            ' With no shots left, each call advances one reload frame: DoubleBarrel goes to
            ' Reload1 with a sound, then reload2, then reload3, and the fourth call plays the
            ' sound, returns to DoubleBarrel and refills the count. Any other frame, such as Fire,
            ' matches no case, and nothing happens.
            Select Case CurrentFrameIndex
                Case GunImagesIndexes.DoubleBarrel
                    CurrentFrameIndex = GunImagesIndexes.Reload1
                    Sounds.Play("breakGun.wav")
                Case GunImagesIndexes.Reload1
                    CurrentFrameIndex = GunImagesIndexes.reload2
                Case GunImagesIndexes.reload2
                    CurrentFrameIndex = GunImagesIndexes.reload3
                Case GunImagesIndexes.reload3
                    Sounds.Play("breakGun.wav")
                    CurrentFrameIndex = GunImagesIndexes.DoubleBarrel
                    Me.NoOfshotsLeft = m_GunMagazine
            End Select
        End If
    End Sub

    'We are not using hard-coded bitmaps (we use an imagelist instead).
    Protected Overrides Sub Initialize_DrawablePlayfieldBitmapObject(ByVal x As Integer, ByVal y As Integer, ByVal imageBitmap As Bitmap, ByVal isWhiteTransparent As Boolean)
    End Sub


End Class
