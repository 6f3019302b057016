' Stand-in for DxLibDLL.DX, the .NET face of the DirectX game library, which is a Windows DLL and
' can't be had here. It holds only the members that the game calls: it draws with System.Drawing
' into a back buffer that ScreenFlip shows in a Windows Forms window, reads pad 1 from the
' keyboard, and has no sound device: a sound is only a name, and its start and stop are printed.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Windows.Forms

Namespace DxLibDLL

    Public Class DX

        Public Const DX_SCREEN_BACK As Integer = -2
        Public Const DX_INPUT_KEY_PAD1 As Integer = 1
        Public Const KEY_INPUT_ESCAPE As Integer = Keys.Escape

        Public Const PAD_INPUT_DOWN As Integer = &H1
        Public Const PAD_INPUT_LEFT As Integer = &H2
        Public Const PAD_INPUT_RIGHT As Integer = &H4
        Public Const PAD_INPUT_UP As Integer = &H8
        ' PAD_INPUT_2 to PAD_INPUT_10 are the next bits up.
        Public Const PAD_INPUT_1 As Integer = &H10

        Private Const SCREEN_W As Integer = 640
        Private Const SCREEN_H As Integer = 480
        Private Const PLAYTYPE_LOOP As Integer = 3

        ' The keys of pad 1 in bit order: the arrows, then buttons 1 to 10.
        Private Shared ReadOnly aPadKeys() As Keys = {Keys.Down, Keys.Left, Keys.Right, Keys.Up,
            Keys.Z, Keys.X, Keys.C, Keys.A, Keys.S, Keys.D, Keys.Q, Keys.W, Keys.Escape, Keys.Space}

        Private Shared fWindowMode As Integer = 1
        Private Shared fTitle As String = ""
        Private Shared fClosed As Boolean
        Private Shared fBright As Integer = 255
        ' What DrawGraph draws images through: no change until SetDrawBright darkens them.
        Private Shared ReadOnly oBrightness As New ImageAttributes()
        Private Shared oForm As Form
        Private Shared ReadOnly oBack As New Bitmap(SCREEN_W, SCREEN_H)
        Private Shared ReadOnly oScreen As Graphics = Graphics.FromImage(oBack)
        Private Shared ReadOnly oFont As New Font(FontFamily.GenericSansSerif, 12, GraphicsUnit.Pixel)
        Private Shared ReadOnly oGraphs As New List(Of Bitmap)
        Private Shared ReadOnly oSounds As New List(Of String)
        Private Shared ReadOnly oPlaying As New HashSet(Of Integer)
        Private Shared ReadOnly oHeld As New HashSet(Of Keys)
        Private Shared ReadOnly oRand As New Random()

        '--- the window

        Public Shared Function ChangeWindowMode(ByVal pFlag As Integer) As Integer
            fWindowMode = pFlag
            Return 0
        End Function

        Public Shared Function SetWindowText(ByVal pText As String) As Integer
            fTitle = pText
            If oForm IsNot Nothing Then oForm.Text = pText
            Return 0
        End Function

        ''' <summary>
        ''' Opens the 640x480 window, full screen where the window mode is 0.
        ''' </summary>
        Public Shared Function DxLib_Init() As Integer
            oForm = New Form()
            oForm.Text = fTitle
            oForm.ClientSize = New Size(SCREEN_W, SCREEN_H)
            oForm.FormBorderStyle = FormBorderStyle.FixedSingle
            oForm.MaximizeBox = False
            If fWindowMode = 0 Then
                oForm.FormBorderStyle = FormBorderStyle.None
                oForm.WindowState = FormWindowState.Maximized
            End If
            AddHandler oForm.KeyDown, Sub(s, e) KeyChange(e.KeyCode, True)
            AddHandler oForm.KeyUp, Sub(s, e) KeyChange(e.KeyCode, False)
            AddHandler oForm.FormClosed, Sub(s, e) fClosed = True
            fClosed = False
            oForm.Show()
            Application.DoEvents()
            Return 0
        End Function

        Public Shared Function DxLib_End() As Integer
            If oForm IsNot Nothing AndAlso Not fClosed Then oForm.Close()
            oForm = Nothing
            Return 0
        End Function

        Public Shared Function SetDrawScreen(ByVal pScreen As Integer) As Integer
            ' Drawing always goes to the back buffer.
            Return 0
        End Function

        Public Shared Function ClearDrawScreen() As Integer
            oScreen.Clear(Color.Black)
            Return 0
        End Function

        Public Shared Function ScreenFlip() As Integer
            If oForm Is Nothing OrElse fClosed Then Return -1
            Using vGraphics As Graphics = oForm.CreateGraphics()
                vGraphics.DrawImageUnscaled(oBack, 0, 0)
            End Using
            Return 0
        End Function

        ''' <summary>
        ''' Handles the window's pending messages: -1 once the window has been closed, else 0.
        ''' </summary>
        Public Shared Function ProcessMessage() As Integer
            Application.DoEvents()
            Return If(fClosed, -1, 0)
        End Function

        '--- input

        ''' <summary>
        ''' Where the window's key events land.
        ''' </summary>
        Friend Shared Sub KeyChange(ByVal pKey As Keys, ByVal pDown As Boolean)
            If pDown Then
                oHeld.Add(pKey)
            Else
                oHeld.Remove(pKey)
            End If
        End Sub

        Public Shared Function CheckHitKey(ByVal pKey As Integer) As Integer
            Return If(oHeld.Contains(CType(pKey, Keys)), 1, 0)
        End Function

        Public Shared Function GetJoypadInputState(ByVal pInputType As Integer) As Integer
            Dim vState As Integer = 0
            For r As Integer = 0 To aPadKeys.Length - 1
                If oHeld.Contains(aPadKeys(r)) Then vState = vState Or (1 << r)
            Next
            Return vState
        End Function

        Public Shared Function GetRand(ByVal pMax As Integer) As Integer
            Return oRand.Next(0, pMax + 1)
        End Function

        '--- graphics

        ''' <summary>
        ''' Reads an image; a backslash in the path is a folder separator. -1 when there is no such file.
        ''' </summary>
        Public Shared Function LoadGraph(ByVal pPath As String) As Integer
            Dim vPath As String = pPath.Replace("\"c, Path.DirectorySeparatorChar)
            If Not File.Exists(vPath) Then Return -1
            Using vImage As Image = Image.FromFile(vPath)
                oGraphs.Add(New Bitmap(vImage))
            End Using
            Return oGraphs.Count - 1
        End Function

        ''' <summary>
        ''' Cuts one image into pAllNum tiles, row by row, and puts their handles into pHandles.
        ''' </summary>
        Public Shared Function LoadDivGraph(ByVal pPath As String, ByVal pAllNum As Integer, ByVal pXNum As Integer, ByVal pYNum As Integer,
                                            ByVal pXSize As Integer, ByVal pYSize As Integer, ByVal pHandles() As Integer) As Integer
            Dim vHandle As Integer = LoadGraph(pPath)
            If vHandle = -1 Then Return -1
            For r As Integer = 0 To pAllNum - 1
                Dim vRect As New Rectangle((r Mod pXNum) * pXSize, (r \ pXNum) * pYSize, pXSize, pYSize)
                oGraphs.Add(oGraphs(vHandle).Clone(vRect, PixelFormat.Format32bppArgb))
                pHandles(r) = oGraphs.Count - 1
            Next
            Return 0
        End Function

        Public Shared Function GetGraphSize(ByVal pHandle As Integer, ByRef pWidth As Integer, ByRef pHeight As Integer) As Integer
            If pHandle < 0 OrElse pHandle >= oGraphs.Count Then Return -1
            pWidth = oGraphs(pHandle).Width
            pHeight = oGraphs(pHandle).Height
            Return 0
        End Function

        ''' <summary>
        ''' Draws an image at (pX, pY), darkened by SetDrawBright; pTrans 0 also copies its transparent pixels.
        ''' </summary>
        Public Shared Function DrawGraph(ByVal pX As Integer, ByVal pY As Integer, ByVal pHandle As Integer, ByVal pTrans As Integer) As Integer
            If pHandle < 0 OrElse pHandle >= oGraphs.Count Then Return -1
            Dim vImage As Bitmap = oGraphs(pHandle)
            oScreen.CompositingMode = If(pTrans = 0, Drawing2D.CompositingMode.SourceCopy, Drawing2D.CompositingMode.SourceOver)
            oScreen.DrawImage(vImage, New Rectangle(pX, pY, vImage.Width, vImage.Height), 0, 0, vImage.Width, vImage.Height, GraphicsUnit.Pixel, oBrightness)
            oScreen.CompositingMode = Drawing2D.CompositingMode.SourceOver
            Return 0
        End Function

        ''' <summary>
        ''' A box from the corner (pX1, pY1) up to the corner (pX2, pY2), filled or as an outline.
        ''' </summary>
        Public Shared Function DrawBox(ByVal pX1 As Integer, ByVal pY1 As Integer, ByVal pX2 As Integer, ByVal pY2 As Integer,
                                       ByVal pColor As UInteger, ByVal pFill As Integer) As Integer
            If pFill <> 0 Then
                Using vBrush As New SolidBrush(ToColor(pColor))
                    oScreen.FillRectangle(vBrush, pX1, pY1, pX2 - pX1, pY2 - pY1)
                End Using
            Else
                Using vPen As New Pen(ToColor(pColor))
                    oScreen.DrawRectangle(vPen, pX1, pY1, pX2 - pX1 - 1, pY2 - pY1 - 1)
                End Using
            End If
            Return 0
        End Function

        Public Shared Function DrawCircle(ByVal pX As Integer, ByVal pY As Integer, ByVal pR As Integer, ByVal pColor As UInteger, ByVal pFill As Integer) As Integer
            If pFill <> 0 Then
                Using vBrush As New SolidBrush(ToColor(pColor))
                    oScreen.FillEllipse(vBrush, pX - pR, pY - pR, pR * 2, pR * 2)
                End Using
            Else
                Using vPen As New Pen(ToColor(pColor))
                    oScreen.DrawEllipse(vPen, pX - pR, pY - pR, pR * 2, pR * 2)
                End Using
            End If
            Return 0
        End Function

        Public Shared Function DrawString(ByVal pX As Integer, ByVal pY As Integer, ByVal pString As String, ByVal pColor As UInteger) As Integer
            Using vBrush As New SolidBrush(ToColor(pColor))
                oScreen.DrawString(pString, oFont, vBrush, pX, pY)
            End Using
            Return 0
        End Function

        Public Shared Function GetDrawStringWidth(ByVal pString As String, ByVal pLength As Integer) As Integer
            Return CInt(oScreen.MeasureString(pString.Substring(0, pLength), oFont).Width)
        End Function

        Public Shared Function GetColor(ByVal pRed As Integer, ByVal pGreen As Integer, ByVal pBlue As Integer) As UInteger
            Return CUInt((pRed << 16) Or (pGreen << 8) Or pBlue)
        End Function

        ''' <summary>
        ''' 255 draws as is, 0 black; the three are kept as one, as the game sets them.
        ''' </summary>
        Public Shared Function SetDrawBright(ByVal pRed As Integer, ByVal pGreen As Integer, ByVal pBlue As Integer) As Integer
            Dim vScale As Single = pRed / 255.0F
            fBright = pRed
            oBrightness.SetColorMatrix(New ColorMatrix(New Single()() {
                New Single() {vScale, 0, 0, 0, 0}, New Single() {0, vScale, 0, 0, 0}, New Single() {0, 0, vScale, 0, 0},
                New Single() {0, 0, 0, 1, 0}, New Single() {0, 0, 0, 0, 1}}))
            Return 0
        End Function

        Private Shared Function ToColor(ByVal pColor As UInteger) As Color
            Return Color.FromArgb(CInt((pColor >> 16) And 255UI) * fBright \ 255, CInt((pColor >> 8) And 255UI) * fBright \ 255,
                                  CInt(pColor And 255UI) * fBright \ 255)
        End Function

        '--- sound: no device, so a sound is its file's name

        Public Shared Function LoadSoundMem(ByVal pPath As String) As Integer
            oSounds.Add(pPath)
            Return oSounds.Count - 1
        End Function

        ''' <summary>
        ''' A looping sound plays until StopSoundMem; any other ends at once.
        ''' </summary>
        Public Shared Function PlaySoundMem(ByVal pHandle As Integer, ByVal pPlayType As Integer) As Integer
            Console.WriteLine("play " & oSounds(pHandle))
            If pPlayType = PLAYTYPE_LOOP Then oPlaying.Add(pHandle)
            Return 0
        End Function

        Public Shared Function StopSoundMem(ByVal pHandle As Integer) As Integer
            If oPlaying.Remove(pHandle) Then Console.WriteLine("stop " & oSounds(pHandle))
            Return 0
        End Function

    End Class

End Namespace
