' Adds an optional message bar to a given form and provides small form helpers. When the
' constructor's flag is true, InitControls adds a hidden panel to the form. ShowSystemMessage
' places that panel just below the visible area, and blendTimer slides it up one pixel per tick.
' ShowMsgTimer then keeps it up for a while before HideSystemMessage slides it back down.
' swSysMsgVisible and ticks tell BlendMessage which way to move and when to stop. The visible size
' comes from GetVisibleHeight and GetVisibleWidth, which InitScrollbar also uses to keep a focused
' control in view.
#region "Imports"
Imports InTheHand.PocketOutlook
Imports InTheHand
Imports System.Windows.Forms.Form
Imports System.Windows.Forms.Panel
Imports System.Drawing.Size
Imports Microsoft.WindowsCE.Forms
#End Region

Public Class clsSystemFunctions
#Region "Declarations"
    ''' <summary>
    ''' Form that receives the message panel; its ClientSize and direct child controls define the
    ''' visible area.
    ''' </summary>
    Private refForm As Form
    Public Enum Platform
        Unknown = -1
        PocketPC2000 = 0
        PocketPC2002 = 1
        PocketPC2003 = 2
    End Enum
    Friend WithEvents blendTimer As Timer
    Friend WithEvents ShowMsgTimer As Timer
    Friend WithEvents lblMessage As Mooseworks.MwLabel
    Friend WithEvents pnlMessage As Panel
    Friend WithEvents pboxMessage As PictureBox
    Private Declare Function SystemParametersInfo Lib "CoreDll" (ByVal uiAction As Integer, _
        ByVal uiParam As Integer, _
        ByVal pvParam _
        As String, _
        ByVal fWinIni As Integer) As Integer
    ''' <summary>
    ''' Passed to SystemParametersInfo so that it writes the platform type as text into the string
    ''' buffer.
    ''' </summary>
    Private Const SPI_GETPLATFORMTYPE As Integer = 257
    ''' <summary>
    ''' False while the panel slides up, true once it is fully shown; BlendMessage moves up while
    ''' false and down while true.
    ''' </summary>
    Private swSysMsgVisible As Boolean = False
    ''' <summary>
    ''' Counts blendTimer ticks within one slide; reset to 0 when a slide ends and when a new
    ''' message starts.
    ''' </summary>
    Private ticks As Integer = 0
    ''' <summary>
    ''' Counts ShowMsgTimer ticks while the message stays up; reset each time the timer is started
    ''' or stopped.
    ''' </summary>
    Private ShowMsgTicks As Integer = 0
#End Region

#Region "Constructor"
    ''' <summary>
    ''' The message methods need the controls made by InitControls, so ShowSystemMessage can only be
    ''' used on instances built with InclusiveSystemMessage set to True.
    ''' </summary>
    Public Sub New(ByRef InitForm As Form, ByVal InclusiveSystemMessage As Boolean)
        refForm = InitForm
        If InclusiveSystemMessage Then
            InitControls()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Turns the running assembly's CodeBase URI into a local file path and keeps only its
    ''' directory, giving the application's folder.
    ''' </summary>
    Public Shared Function AppPath() As String
        Return System.IO.Path.GetDirectoryName(New Uri(System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase).LocalPath)
    End Function

    Public Function GetPlatform() As Platform
        Dim ret As Integer
        Dim pvParam As String
        Dim strPlatform As String
        Dim os As System.OperatingSystem

        ' The spaces serve as a writable buffer, and its length is passed as the buffer size; the
        ' API ends the platform name with a null character.
        pvParam = "                                   "
        strPlatform = String.Empty
        os = Environment.OSVersion

        ret = SystemParametersInfo(SPI_GETPLATFORMTYPE, pvParam.Length, pvParam, 0)

        If ret <> 0 Then
            strPlatform = pvParam.Substring(0, pvParam.IndexOf(Chr(0)))

            ' Major version 3 gives PocketPC2002 for the name "PocketPC" and PocketPC2000 for any
            ' other name. Version 4 must also report "PocketPC" to give PocketPC2003. Every other
            ' case, including a zero return from the API, ends at Unknown.
            If os.Version.Major = 3 Then
                If strPlatform = "PocketPC" Then
                    Return Platform.PocketPC2002
                Else
                    Return Platform.PocketPC2000
                End If
            ElseIf os.Version.Major = 4 Then
                If strPlatform = "PocketPC" Then
                    Return Platform.PocketPC2003
                End If
            End If
        End If

        Return Platform.Unknown
    End Function

    ''' <summary>
    ''' ArrList gives the focus order of controls that share one parent, and arrow keys cycle
    ''' through it with wrap-around. With three entries, Up from index 0 focuses index 2, and Down
    ''' from index 2 focuses index 0.
    ''' </summary>
    Public Function JumpTo(ByVal ArrList As ArrayList, ByVal sender As Object, ByVal Key As Integer)
        Dim parent As Control = CType(ArrList(0), Control).Parent
        Dim Index As Integer
        If Key = Keys.Up Or Keys.Down Then
            Try
                ' If the sender is not among the parent's controls, the lookup throws, and the
                ' empty Catch leaves the focus unchanged.
                Index = ArrList.IndexOf(parent.Controls(parent.Controls.IndexOf(CType(sender, Control))))
                Select Case Key
                    Case Keys.Up
                        CType(ArrList(IIf(Index = 0, ArrList.Count - 1, Index - 1)), Control).Focus()
                    Case Keys.Down
                        CType(ArrList(IIf(Index = ArrList.Count - 1, 0, Index + 1)), Control).Focus()
                End Select
            Catch
            End Try
        End If
    End Function

    ''' <summary>
    ''' Clears only the direct children of Parent; text boxes nested in panels inside it are left as
    ''' they are.
    ''' </summary>
    Public Shared Function ClearTextBoxes(ByRef Parent As Control)
        ' =============================================
        ' Name:				ClearTextBoxes
        ' Description:		Leert für Parent alle Textboxen
        ' =============================================

        Dim i As Integer
        For i = 0 To Parent.Controls.Count - 1
            If TypeOf (Parent.Controls.Item(i)) Is TextBox Then Parent.Controls.Item(i).Text = ""
        Next i
    End Function

#Region "CallMessageWindow"
    ''' <summary>
    ''' Builds a 184x17 panel with a 16x16 icon at its left and a label beside it, then adds the
    ''' hidden panel to refForm.
    ''' </summary>
    Private Sub InitControls()
        ' =============================================
        ' Name:				InitControls
        ' Description:		Initialisiert die benötigten Controls für die SystemMessage
        ' =============================================
        blendTimer = New Timer()
        ShowMsgTimer = New Timer()
        lblMessage = New Mooseworks.MwLabel()
        pnlMessage = New Panel()
        pboxMessage = New PictureBox()


        ' One pixel of movement per 30 ms blend tick; ShowMsgTimer counts whole seconds.
        blendTimer.Interval = 30
        ShowMsgTimer.Interval = 1000

        ' lblMessage
        lblMessage.AutoSize = False
        lblMessage.BackColor = Color.White
        lblMessage.BorderColor = Color.Black
        lblMessage.BorderShadowColor = Color.LightGray
        lblMessage.BorderSize = 1
        lblMessage.BorderStyle = System.Windows.Forms.BorderStyle.None
        lblMessage.Location = New Point(16, 1)
        lblMessage.MaxLimit = 0
        lblMessage.MinLimit = 0
        lblMessage.Size = New Size(168, 16)
        lblMessage.Tag = ""
        lblMessage.Text = "MwLabel1"
        lblMessage.TextAlign = ContentAlignment.TopLeft

        ' pboxMessage
        pboxMessage.Location = New Point(0, 1)
        pboxMessage.Size = New Size(16, 16)


        ' pnlMessage
        pnlMessage.BackColor = Color.Lime
        pnlMessage.Controls.Add(pboxMessage)
        pnlMessage.Controls.Add(lblMessage)
        pnlMessage.Location = New Point(488, 8)
        pnlMessage.Size = New Size(184, 17)
        pnlMessage.Visible = False

        refForm.Controls.Add(pnlMessage)
    End Sub

    Public Function ShowSystemMessage(ByRef ImageList As ImageList, ByVal Message As String, ByVal Status As Integer)
        ' =============================================
        ' Name:				ShowSystemMessage
        ' Description:		Zeigt ein System-Message-Fenster an
        ' =============================================
        pnlMessage.Visible = True
        ' Status 0 also plays a sound. Any value other than 0, 1 or 2 keeps the previous icon and
        ' color, and ImageList must hold an image at the index used.
        Select Case Status
            Case 0
                Dim player As New Sound
                player.Play("\windows\LowBatt.wav")
                pboxMessage.Image = ImageList.Images(0)
                pnlMessage.BackColor = Color.Red
            Case 1
                pboxMessage.Image = ImageList.Images(1)
                pnlMessage.BackColor = Color.Yellow
            Case 2
                pboxMessage.Image = ImageList.Images(2)
                pnlMessage.BackColor = Color.Green
        End Select

        lblMessage.Text = Message
        ' The panel spans the visible width and its top sits on the visible bottom edge, so it
        ' starts just out of view and slides up from there.
        pnlMessage.Location = New Point(0, 0)
        pnlMessage.Width = GetVisibleWidth()
        lblMessage.Width = pnlMessage.Width - pboxMessage.Width
        pnlMessage.Top = GetVisibleHeight()

        pnlMessage.Visible = True
        pnlMessage.BringToFront()
        ' Resetting the flag, ticks and ShowMsgTimer restarts the slide-in, even if a message is
        ' already showing or sliding out.
        swSysMsgVisible = False
        ticks = 0
        ShowMsgTimer.Enabled = False

        blendTimer.Enabled = True
        pnlMessage.Focus()
    End Function

    ''' <summary>
    ''' Since ticks is raised before each call, a 17-pixel panel moves 18 pixels (ticks 1 to 18) and
    ''' stops at tick 19, about 570 ms at 30 ms per tick. Sliding in ends by starting ShowMsgTimer;
    ''' sliding out moves the same 18 pixels back to the start.
    ''' </summary>
    Private Sub BlendMessage()
        ' =============================================
        ' Name:				BlendMessage
        ' Description:		"Blendet" die SystemMessage langsam Ein/Aus
        ' =============================================
        If Not swSysMsgVisible Then
            If ticks > pnlMessage.Height + 1 Then
                blendTimer.Enabled = False
                ticks = 0
                pnlMessage.Visible = True
                swSysMsgVisible = True
                ShowMsgTicks = 0
                ShowMsgTimer.Enabled = True
            Else
                pnlMessage.Top = pnlMessage.Top - 1
            End If
        Else
            If ticks > pnlMessage.Height + 1 Then
                blendTimer.Enabled = False
                ticks = 0
                swSysMsgVisible = False
            Else
                pnlMessage.Top = pnlMessage.Top + 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does nothing while the panel is still sliding in, because swSysMsgVisible only becomes true
    ''' at the end of that slide.
    ''' </summary>
    Public Sub HideSystemMessage()
        ' =============================================
        ' Name:				HideSystemMessage
        ' Description:		"Blendet" die SystemMessage langsam Aus
        ' =============================================
        If swSysMsgVisible Then
            ShowMsgTimer.Enabled = False
            ShowMsgTicks = 0
            blendTimer.Enabled = True
        End If
    End Sub

    Private Sub blendTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles blendTimer.Tick
        ticks = ticks + 1
        BlendMessage()
    End Sub

    Private Sub ShowMsgTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowMsgTimer.Tick
        ShowMsgTicks = ShowMsgTicks + 1
        ' With a 1000 ms interval, the hide starts on the 16th tick, about 16 seconds after the
        ' panel is fully shown.
        If ShowMsgTicks > 15 Then
            HideSystemMessage()
        End If
    End Sub

    ''' <summary>
    ''' ShowSystemMessage gives the panel focus, so tapping elsewhere starts the slide-out early.
    ''' </summary>
    Public Sub pnlMessage_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlMessage.LostFocus
        ' =============================================
        ' Name:				pnlMessage_LostFocus
        ' Description:		"Blendet" die SystemMessage langsam Aus
        ' =============================================
        HideSystemMessage()
    End Sub
#End Region

    ''' <summary>
    ''' The bar's Maximum is the panel height plus 12, minus the bar height. A 400-pixel panel with
    ''' a 268-pixel bar gives 144. A panel shorter than the bar hides the bar and resets the panel
    ''' and scroll value to the top.
    ''' </summary>
    Public Function InitScrollbar(ByRef VScrollBar As VScrollBar, ByRef ActivePanel As Panel, ByVal ActiveCtrl As Control)
        ' =============================================
        ' Name:				InitScrollbar
        ' Description:		Initialisiert die Scrolleiste
        ' =============================================
        If ActivePanel IsNot Nothing Then
            If ActivePanel.Visible Then
                Dim ScrollValue = VScrollBar.Value

                VScrollBar.Height = GetVisibleHeight()
                VScrollBar.Maximum = ActivePanel.Height + 12 - VScrollBar.Height

                If ActivePanel.Height < VScrollBar.Height Then
                    VScrollBar.Visible = False
                    ActivePanel.Top = 0
                    ScrollValue = 0
                Else
                    VScrollBar.Visible = True
                End If

                If ActiveCtrl IsNot Nothing Then
                    ' This is the control's bottom edge as seen from outside the scrolled panel.
                    ' Above the top it scrolls up, below the bar it scrolls down, each with a
                    ' 5-pixel margin, but never up past the top.
                    Dim RealPosY = ActiveCtrl.Bounds.Bottom + ActivePanel.Top
                    If RealPosY < ActiveCtrl.Height Then
                        ' A control whose bottom edge is at 100 and whose height is 20, with the
                        ' panel's Top at -90, gives RealPosY 10. That is below 20, so a value of
                        ' 90 becomes 90 + (10 - 20) - 5 = 75.
                        VScrollBar.Value = Math.Max(0, ScrollValue + (RealPosY - ActiveCtrl.Height) - 5)
                    ElseIf RealPosY > VScrollBar.Bounds.Bottom Then
                        ' With the bar's bottom at 268 and RealPosY 280, the value grows by 12 + 5
                        ' = 17.
                        VScrollBar.Value = ScrollValue + (RealPosY - VScrollBar.Bounds.Bottom) + 5
                    Else
                        VScrollBar.Value = ScrollValue
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' The first enabled InputPanel among the form's direct controls takes its height off the
    ''' client height.
    ''' </summary>
    Private Function GetVisibleHeight() As Integer
        ' =============================================
        ' Name:				GetVisibleHeight
        ' Description:		Holt die aktuell sichtbare Höhe des Frames
        ' =============================================
        Dim actCtrl As Control

        For Each actCtrl In refForm.Controls
            If TypeOf CObj(actCtrl) Is InputPanel Then
                If actCtrl.Enabled Then
                    Return (refForm.ClientSize.Height - actCtrl.Height)
                End If
            End If
        Next

        Return refForm.ClientSize.Height
    End Function

    ''' <summary>
    ''' The first visible VScrollBar among the form's direct controls takes its width off the client
    ''' width.
    ''' </summary>
    Private Function GetVisibleWidth() As Integer
        ' =============================================
        ' Name:				GetVisibleWidth
        ' Description:		Holt die aktuell sichtbare Breite des Frames
        ' =============================================
        Dim actCtrl As Control

        For Each actCtrl In refForm.Controls
            If TypeOf actCtrl Is VScrollBar Then
                If actCtrl.Visible Then
                    Return (refForm.ClientSize.Width - actCtrl.Width)
                End If
            End If
        Next

        Return refForm.ClientSize.Width
    End Function

    ''' <summary>
    ''' Returns a new bitmap; the source is only read. Every pixel whose color exactly matches pixel
    ''' (1,1) shows bgcolor instead, so the source must be at least 2x2 pixels.
    ''' </summary>
    Public Function FakeTransparency(ByRef bmp As Bitmap, ByVal bgcolor As System.Drawing.Color) As System.Drawing.Bitmap
        ' A new bitmap that will be the same size as the source bitmap
        Dim newBmp As New Bitmap(bmp.Width, bmp.Height)

        ' create a Graphics for the new bitmap and fill it with our desired background color
        Dim myg As Graphics = Graphics.FromImage(newBmp)
        Dim rect As New Rectangle(0, 0, bmp.Width, bmp.Height)
        Dim sb As New SolidBrush(bgcolor)
        myg.FillRectangle(sb, rect)

        ' now set a imageattributes class to consider the 1,1 pixel to be the transparency 
        Dim ia As New Imaging.ImageAttributes()
        Dim c As Color = bmp.GetPixel(1, 1)
        ia.SetColorKey(c, c)

        ' Now draw the source bitmap onto the new bitmap and the background color
        ' will be shown through the transparency.
        Dim r As New Rectangle(0, 0, bmp.Width, bmp.Height)
        myg.DrawImage(bmp, r, 0, 0, bmp.Width, bmp.Height, GraphicsUnit.Pixel, ia)
        ia.Dispose()
        sb.Dispose()
        myg.Dispose()

        Return newBmp
    End Function
End Class
