' Shows a message dialog that counts down and closes itself, and reports through the public Result
' field which button was pressed or that the countdown ran out. Callers set the write-only
' properties, usually DialogType first, which picks the icon, buttons, texts and turns auto-close
' on, and then show the form. Form_Load centers the form, restarts the countdown from
' AutoCloseStartAt and focuses the chosen default button. Each timer Elapsed tick lowers the
' counter; once it drops below zero the form records an AutoClose result, briefly focuses the
' FocusOnClose button and closes. Showing or hiding the auto-close panel or the "don't show again"
' panel grows or shrinks the form by that panel's height.
Option Strict On
Option Explicit On

Namespace AutoCloseMsgBox
Public Class Form
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Last seen visibility of each panel, so its VisibleChanged handler changes the form height
    ''' only when the state really flips, never twice for the same state.
    ''' </summary>
    Private _lastPanelCloseVisible As Boolean
    Private _lastPanelIgnoreVisible As Boolean
    ''' <summary>
    ''' Count the countdown starts from; 30 unless AutoCloseStartAt is set before the form loads.
    ''' </summary>
    Private _autoCloseStartAt As Integer = 30
    ''' <summary>
    ''' Current countdown value, lowered by one on each Elapsed tick and shown in the auto-close
    ''' label.
    ''' </summary>
    Private _autoCloseCounter As Integer
    ''' <summary>
    ''' Control that had focus when the stop link was pressed, found by RememberFocusedControl and
    ''' refocused after the countdown stops.
    ''' </summary>
    Private _lastFocusOn As Control

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        panelAutoClose.Visible = timerCloseForm.Enabled

        _autoCloseCounter = _autoCloseStartAt
        ' Synced after the visibility is set, so later VisibleChanged events compare against the
        ' starting state.
        _lastPanelCloseVisible = panelAutoClose.Visible

    End Sub

#End Region


    ''' <summary>
    ''' Set just before each Close in this class. A button's Close also stops the countdown, so it
    ''' cannot replace the choice later.
    ''' </summary>
    Public Result As Result
    Private _dialogType As DialogType
    Private _defaultBttn As DefaultBttn
    Private _focusOnClose As FocusOnClose = AutoCloseMsgBox.FocusOnClose.Default


#Region "Designer Setting Properties"

    ''' <summary>
    ''' Applies a preset: hides the unused button panel and sets the icon, the enabled buttons, the
    ''' button focused on auto-close, the checkbox text and the Cancel/Accept button. OkCancel
    ''' reuses the Yes/No buttons with new captions, so its results are Yes or No values. Every
    ''' preset ends by enabling auto-close, so a caller who wants no countdown must set
    ''' EnableAutoClose to False afterwards.
    ''' </summary>
    Public WriteOnly Property DialogType() As DialogType
        Set(ByVal Value As DialogType)
            _dialogType = Value
            Select Case Value
                Case AutoCloseMsgBox.DialogType.Question
                    panelOkButton.Visible = False
                    IconType = AutoCloseMsgBox.IconType.Question
                    Buttons = AutoCloseMsgBox.Buttons.YesNo
                    FocusOnClose = AutoCloseMsgBox.FocusOnClose.NoBttn
                    FutureIgnoreText = "Do not ask me this question again."
                    ' Form_Load assigns cmdNo as CancelButton again for every dialog type.
                    MyClass.CancelButton = cmdNo

                Case AutoCloseMsgBox.DialogType.OkCancel
                    panelOkButton.Visible = False
                    IconType = AutoCloseMsgBox.IconType.Info
                    Buttons = AutoCloseMsgBox.Buttons.YesNo
                    FocusOnClose = AutoCloseMsgBox.FocusOnClose.NoBttn
                    FutureIgnoreText = "Do not show this dialog again."
                    MyClass.CancelButton = cmdNo
                    cmdNo.Text = "Cancel"
                    cmdYes.Text = "Ok"

                Case AutoCloseMsgBox.DialogType.OkOnly
                    panelYesNoButtons.Visible = False
                    IconType = AutoCloseMsgBox.IconType.Info
                    Buttons = AutoCloseMsgBox.Buttons.Ok
                    FocusOnClose = AutoCloseMsgBox.FocusOnClose.OkBttn
                    FutureIgnoreText = "Do not show this dialog again."
                    MyClass.AcceptButton = cmdOk
            End Select

            EnableAutoClose = True

        End Set
    End Property

    ''' <summary>
    ''' Only disables the other panel's buttons; it does not hide them.
    ''' </summary>
    Public WriteOnly Property Buttons() As Buttons
        Set(ByVal Value As Buttons)
            Select Case Value
                Case AutoCloseMsgBox.Buttons.Ok
                    panelYesNoButtons.Enabled = False
                Case AutoCloseMsgBox.Buttons.YesNo
                    panelOkButton.Enabled = False
            End Select
        End Set
    End Property

    Public WriteOnly Property IconType() As IconType
        Set(ByVal Value As IconType)
            Select Case Value
                Case AutoCloseMsgBox.IconType.Critical
                    pictureMsgType.Icon = IconUtil.MsgboxCritical
                Case AutoCloseMsgBox.IconType.Exclamation
                    pictureMsgType.Icon = IconUtil.MsgboxExclamation
                Case AutoCloseMsgBox.IconType.Info
                    pictureMsgType.Icon = IconUtil.MsgboxInfo
                Case AutoCloseMsgBox.IconType.Question
                    pictureMsgType.Icon = IconUtil.MsgboxQuestion
                ' Any unlisted value falls back to the info icon.
                Case Else
                    pictureMsgType.Icon = IconUtil.MsgboxInfo
            End Select
            pictureMsgType.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Only stored here; Form_Load reads it to choose which button gets initial focus, and any
    ''' other value leaves focus where WinForms puts it.
    ''' </summary>
    Public WriteOnly Property DefaultBttn() As DefaultBttn
        Set(ByVal Value As DefaultBttn)
            _defaultBttn = Value
        End Set
    End Property

    ''' <summary>
    ''' Read only when the countdown runs out, to show which button the automatic close stands for.
    ''' </summary>
    Public WriteOnly Property FocusOnClose() As FocusOnClose
        Set(ByVal Value As FocusOnClose)
            _focusOnClose = Value
        End Set
    End Property

    Public WriteOnly Property FormTitle() As String
        Set(ByVal Value As String)
            Text = Value
        End Set
    End Property


    Public WriteOnly Property QuestionText() As String
        Set(ByVal Value As String)
            rtbMainText.Text = Value
        End Set
    End Property

    Public WriteOnly Property FutureIgnoreText() As String
        Set(ByVal Value As String)
            checkDontShowAgain.Text = Value
        End Set
    End Property

    Public WriteOnly Property ShowFutureIgnorePanel() As Boolean
        Set(ByVal Value As Boolean)
            panelDontShow.Visible = Value
        End Set

    End Property
#End Region

    Public WriteOnly Property AutoCloseStartAt() As Integer
        Set(ByVal Value As Integer)
            _autoCloseStartAt = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter reports the timer's state. The setter stops the timer before changing Enabled,
    ''' and the panel's visibility follows it, so the panel resize handler adjusts the form height.
    ''' </summary>
    Public Property EnableAutoClose() As Boolean
        Get
            Return timerCloseForm.Enabled
        End Get
        Set(ByVal Value As Boolean)
            timerCloseForm.Stop()
            timerCloseForm.Enabled = Value
            panelAutoClose.Visible = timerCloseForm.Enabled
        End Set
    End Property

    Private Sub Form_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        MyClass.CancelButton = cmdNo

        ''defaults to center in parent
        If Not (Owner Is Nothing) AndAlso (Owner.WindowState <> FormWindowState.Minimized) Then
            ' Centers on the owner only when an owner exists and is not minimized; otherwise the
            ' form is centered on the screen.
            Me.CenterToParent()
        Else
            Me.CenterToScreen()
        End If

        If EnableAutoClose Then
            ' The counter is reset here, so an AutoCloseStartAt value set after construction still
            ' takes effect.
            _autoCloseCounter = _autoCloseStartAt
            timerCloseForm.Enabled = True
            timerCloseForm.Start()

            UpdateAutoCloseMsg(_autoCloseStartAt)

        End If

        ' The button is both selected and focused; values not listed here leave focus unchanged.
        Select Case _defaultBttn
            Case AutoCloseMsgBox.DefaultBttn.No
                cmdNo.Select()
                cmdNo.Focus()
            Case AutoCloseMsgBox.DefaultBttn.Yes
                cmdYes.Select()
                cmdYes.Focus()
            Case AutoCloseMsgBox.DefaultBttn.Ok
                cmdOk.Select()
                cmdOk.Focus()
        End Select

    End Sub


    ''' <summary>
    ''' Each button records its result, with the FutureIgnore variant when the box is checked. It
    ''' stops the timer before closing, so a pending tick cannot replace the result with AutoClose.
    ''' </summary>
    Private Sub cmdYes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdYes.Click
        If checkDontShowAgain.Checked Then
            Result = AutoCloseMsgBox.Result.YesAndFutureIgnore
        Else
            Result = AutoCloseMsgBox.Result.Yes
        End If
        timerCloseForm.Stop()
        Me.Close()
    End Sub
    Private Sub cmdNo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdNo.Click
        If checkDontShowAgain.Checked Then
            Result = AutoCloseMsgBox.Result.NoAndFutureIgnore
        Else
            Result = AutoCloseMsgBox.Result.No
        End If
        timerCloseForm.Stop()
        Me.Close()
    End Sub

    ''' <summary>
    ''' The label text is built from the _autoCloseCounter field.
    ''' </summary>
    Private Sub UpdateAutoCloseMsg(ByVal timeleft As Integer)
        lblAutoCloseMsg.Text = ("This window will automatically close in " & _
                                    _autoCloseCounter.ToString & " seconds.")
    End Sub

    ''' <summary>
    ''' Adds or removes the panel's height from the client area. For example, a 40-pixel panel turns
    ''' a 200-pixel-high client area into 240 when it is shown and back to 200 when it is hidden.
    ''' </summary>
    Private Sub panelAutoClose_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles panelAutoClose.VisibleChanged
        ''resize the entire height based on whether we are visible or not
        If panelAutoClose.Visible Then
            ''we are visible. was it false before
            If Not (_lastPanelCloseVisible) Then
                Me.ClientSize = New Size(Me.ClientSize.Width, Me.ClientSize.Height + panelAutoClose.Height)
            End If
        Else
            ''NOT visible. was it true before?
            If _lastPanelCloseVisible Then
                Me.ClientSize = New Size(Me.ClientSize.Width, Me.ClientSize.Height - panelAutoClose.Height)
            End If
        End If

        ''save this value for next time
        _lastPanelCloseVisible = panelAutoClose.Visible

    End Sub

    ''' <summary>
    ''' Example with a start of 30: ticks take the counter 29, 28 … 0, and the 31st tick makes it
    ''' -1, which triggers the close.
    ''' </summary>
    Private Sub timerCloseForm_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles timerCloseForm.Elapsed
        _autoCloseCounter -= 1
        If _autoCloseCounter < 0 Then
            timerCloseForm.Stop()
            If checkDontShowAgain.Checked Then
                Result = AutoCloseMsgBox.Result.AutoCloseAndFutureIgnore
            Else
                Result = AutoCloseMsgBox.Result.AutoClose
            End If

            Select Case _focusOnClose
                Case AutoCloseMsgBox.FocusOnClose.NoBttn
                    cmdNo.Focus()
                Case AutoCloseMsgBox.FocusOnClose.OkBttn
                    cmdOk.Focus()
                Case AutoCloseMsgBox.FocusOnClose.YesBttn
                    cmdYes.Focus()
            End Select
            ' DoEvents lets the focus change repaint, and the 500 ms sleep keeps it on screen
            ' before the form closes.
            Application.DoEvents()
            System.Threading.Thread.Sleep(500)
            Me.Close()
        End If

        ''update the countdown message
        UpdateAutoCloseMsg(_autoCloseCounter)

    End Sub

    ''' <summary>
    ''' Depth-first walk that recurses into each child before testing the child itself, and stops
    ''' scanning a level at its first focused control. Debug.WriteLine prints every visited
    ''' control's name and focus state.
    ''' </summary>
    Private Sub RememberFocusedControl(ByVal cntrl As Control)
        Dim subCntrl As Control
        For Each subCntrl In cntrl.Controls
            System.Diagnostics.Debug.WriteLine(subCntrl.Name & " - " & subCntrl.Focused.ToString)
            RememberFocusedControl(subCntrl)
            If subCntrl.Focused Then
                _lastFocusOn = subCntrl
                Exit For
            End If
        Next
    End Sub

    Private Sub linklblStopAutoClose_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linklblStopAutoClose.LinkClicked
        ''stop the autoclose count
        timerCloseForm.Enabled = False
        ' Hiding the panel also shrinks the form through its VisibleChanged handler.
        panelAutoClose.Visible = False
        ''focus back on last focused control
        If _lastFocusOn IsNot Nothing Then
            _lastFocusOn.Focus()
        End If
    End Sub

    ''' <summary>
    ''' MouseDown runs before the click can move focus onto the link, so the control focused before
    ''' it can still be found.
    ''' </summary>
    Private Sub linklblStopAutoClose_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles linklblStopAutoClose.MouseDown
        RememberFocusedControl(Me)
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        If checkDontShowAgain.Checked Then
            Result = AutoCloseMsgBox.Result.OkAndFutureIgnore
        Else
            Result = AutoCloseMsgBox.Result.Ok
        End If
        timerCloseForm.Stop()
        Me.Close()

    End Sub

    ''' <summary>
    ''' Same height adjustment as the auto-close panel, using its own last-visible flag.
    ''' </summary>
    Private Sub panelDontShow_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles panelDontShow.VisibleChanged
        ''resize the entire height based on whether we are visible or not
        If panelDontShow.Visible Then
            ''we are visible. was it false before
            If Not (_lastPanelIgnoreVisible) Then
                Me.ClientSize = New Size(Me.ClientSize.Width, Me.ClientSize.Height + panelDontShow.Height)
            End If
        Else
            ''NOT visible. was it true before?
            If _lastPanelIgnoreVisible Then
                Me.ClientSize = New Size(Me.ClientSize.Width, Me.ClientSize.Height - panelDontShow.Height)
            End If
        End If

        ''save this value for next time
        _lastPanelIgnoreVisible = panelDontShow.Visible
    End Sub
End Class
End Namespace
