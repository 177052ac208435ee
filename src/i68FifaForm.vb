' Provides a base window that lays out a shared set of buttons and labels for a compact or a
' larger style, turns the current application and work state into a localized status line, cursor
' and exit permission, and lets the user move the window by dragging its surface or labels. State
' flows through two properties: assigning AppStatus, or changing WorkStatus, raises
' ApplicationStatusChanged. That event's handler refreshes the text through SetStatusLabel, sets
' the cursor, CanExitApp and flashing, and after finished work pauses briefly before returning
' AppStatus to Waiting. Assigning a non-Waiting AppStatus while no work is progressing also
' switches WorkStatus to Progressing, so callers set AppStatus when work starts and set WorkStatus
' to a final state when it ends. Language selection is shared by all instances through a static
' property and event.
Imports System.IO
Imports System.Reflection.Assembly
Imports FifaLibrary14
Imports SharpCompress
Imports SharpCompress.Common
Imports SharpCompress.Readers
Public Class i68FifaForm

#Region " Strumenti "
    ''' <summary>
    ''' Shared, so every form of this type and any other code logging through it write to one and
    ''' the same manager instance.
    ''' </summary>
    Public Shared Logger As New i68LOGManager
#End Region
#Region " Variabili "
#Region " Generale "
    Protected Friend Sentinel As i68MessageBox
    ''' <summary>
    ''' Keeps the section and key of the last lookup between calls, which is why SetStatusLabel sets
    ''' the section again at its start before reading any key.
    ''' </summary>
    Protected Friend LanguageReader As New i68INIManager
    ''' <summary>
    ''' Recomputed by the status-change handler: true only while AppStatus is Waiting, false in
    ''' every other state.
    ''' </summary>
    Public CanExitApp As Boolean = True
    Public CanOpenApp As Boolean = False
    Public CurrentWorkName As WorkNames
    Public CurrentLocalization As i68FifaManager.Localizations
#End Region
#Region " DragForm "
    Private MouseDragging As Boolean
    Private MouseX As Integer
    Private MouseY As Integer
#End Region
#End Region
#Region " Proprietà "
    Private _AppStatus As AppStates
    Private _WorkStatus As WorkStates
    ''' <summary>
    ''' Backing store of CurrentLanguage; assigning this public field directly changes the language
    ''' without raising ApplicationLanguageChanged.
    ''' </summary>
    Public Shared _CurrentLanguage As AppLanguages
    Private _IsMultiThreadingEnabled As Boolean
#End Region
#Region " Eventi "
    Public Shared Event ApplicationLanguageChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Shared Event ApplicationStatusChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Shared Event WorkStatusChanged(ByVal sender As Object, ByVal e As EventArgs)
#End Region
#Region " Enumerazioni "
    Public Enum AppLanguages
        Eng 'Inglese
        Ita 'Italiano
        Esp 'Spagnolo
        Fra 'Francese
        Pol 'Polacco
        Rom 'Rumeno
        Gre 'Greco
    End Enum
    ''' <summary>
    ''' Releasing has no case in SetStatusLabel, so the previous status text stays; in the status
    ''' handler it falls to the last branch along with the working states.
    ''' </summary>
    Public Enum AppStates
        Waiting 'In attesa di operazione
        Opening 'Inizializzazione applicazione
        Initializing 'Inizializzazione ambiente di lavoro
        Working 'Elaborazione di un'operazione
        Loading 'Caricamento del database
        Writing 'Salvataggio del database
        Releasing
        Closing
        Connecting
    End Enum
    ''' <summary>
    ''' Only names with their own case in SetStatusLabel get a dedicated text; SystemInitializing,
    ''' SystemReleasing, DatabaseSaving and GenericElaboration fall to the generic Working text.
    ''' GenericElaboration is fixed at 20, leaving a gap after ScriptExecution at 10.
    ''' </summary>
    Public Enum WorkNames
        SystemInitializing
        SystemReleasing
        IndexesRegeneration
        DatabaseLoading
        DatabaseSaving
        FilesChecking
        FilesInstallation
        PatchInstallation
        AppUpdating
        DataMerging
        ScriptExecution
        GenericElaboration = 20
    End Enum
    ''' <summary>
    ''' Any value other than Progressing counts as finished work in the status handler, which for
    ''' most application states then pauses and returns AppStatus to Waiting.
    ''' </summary>
    Public Enum WorkStates
        Completed
        Progressing
        Aborted
        Canceled
        Failed
    End Enum
    Public Enum FormStyles
        Compact
        Full
        Large
    End Enum
#End Region
#Region " Strumenti "
#End Region
#Region " Costruttore "
    ''' <summary>
    ''' InitializeComponent runs here, before SetFormStyle or SetStatusLabel can be called, since
    ''' both read and move the form's buttons and labels.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
#End Region
#Region " Metodi "
#Region " Elementi Interfaccia "
    ''' <summary>
    ''' Compact sets the window size, fonts and button sizes explicitly; Full and Large share Case
    ''' Else, which keeps the designer's sizes and fonts and only moves controls. Buttons are
    ''' chained right to left, each placed from the Left of the one set before it, so the assignment
    ''' order matters. Example for Compact: width 640 puts btnExit at 640-16-76 = 548, btnLog at
    ''' 548-76-3 = 469 and btnCancel at 469-76-3 = 390.
    ''' </summary>
    Protected Friend Sub SetFormStyle()
        Select Case FormStyle
            Case FormStyles.Compact
                Me.WindowState = FormWindowState.Normal
                ' Me.Width is read after this assignment, so the button positions below follow the
                ' new size rather than the old one.
                Me.Size = New System.Drawing.Size(640, 384)
                btnFlag.Size = New System.Drawing.Size(55, 26)
                btnFlag.Location = New System.Drawing.Point(18, 62)
                Dim FontType As New Font("Segoe UI", 11)
                btnExit.Font = FontType
                btnExit.Size = New System.Drawing.Size(76, 32)
                btnExit.Location = New System.Drawing.Point(Me.Width - 16 - btnExit.Width, 336)
                btnLog.Font = FontType
                btnLog.Size = New System.Drawing.Size(76, 32)
                btnLog.Location = New System.Drawing.Point(btnExit.Left - btnLog.Width - 3, 336)
                btnCancel.Font = FontType
                btnCancel.Size = New System.Drawing.Size(76, 32)
                btnCancel.Location = New System.Drawing.Point(btnLog.Left - btnCancel.Width - 3, 336)
                ' Compact hides these two; Case Else sets no visibility, so after switching from
                ' Compact to another style they stay hidden until something shows them.
                btnShow.Visible = False
                btnFeatures.Visible = False
                lblSystem.Location = New Point(9, 48)
                lblSystem.Size = New Point(620, 20)
                lblVersion.Location = New Point(493, 25)
                lblUpdate.Location = New Point(600, 20)
                lblStatus.Location = New Point(16, 340)
            Case Else
                Me.WindowState = FormWindowState.Normal
                Me.Size = New Size(1280, 768)
                btnFlag.Location = New Point(102, 70)
                ' With width 1280 the exit button's right edge sits 28 px from the window edge;
                ' Show and Features form a second row above at y 694 on the same right margin.
                btnExit.Location = New Point(Me.Width - 28 - btnExit.Width, 720)
                btnLog.Location = New Point(btnExit.Left - btnLog.Width - 2, 720)
                btnCancel.Location = New Point(btnLog.Left - btnCancel.Width - 2, 720)
                btnFeatures.Location = New Point(Me.Width - 28 - btnFeatures.Width, 694)
                btnShow.Location = New Point(btnFeatures.Left - btnShow.Width - 2, 694)
                lblSystem.Location = New Point(200, 80)
                lblSystem.Size = New Point(900, 30)
                lblVersion.Location = New Point(1050, 45)
                lblUpdate.Location = New Point(1050, 60)
                lblStatus.Location = New Point(24, 704)
        End Select
    End Sub
    ''' <summary>
    ''' Every text comes from the language file and falls back to the English literal when the key
    ''' reads empty. The section starts as StatusStrings and carries through the With block, so
    ''' cases that set only KeyName read from StatusStrings. States with no case here, such as
    ''' Releasing, and Initializing or Closing with a work state other than Progressing or
    ''' Completed, leave the label text unchanged.
    ''' </summary>
    Protected Friend Sub SetStatusLabel()
        Dim NewStatus As String = ""
        With LanguageReader
            .SectionName = "StatusStrings"
            Select Case AppStatus
                Case AppStates.Waiting
                    .KeyName = "Waiting"
                    NewStatus = .ReadKey
                    If NewStatus <> "" Then lblStatus.Text = NewStatus Else lblStatus.Text = "Ready to work!"
                Case AppStates.Opening
                    .KeyName = "Opening"
                    NewStatus = .ReadKey
                    If NewStatus <> "" Then lblStatus.Text = NewStatus Else lblStatus.Text = "Starting application..."
                Case AppStates.Initializing
                    Select Case WorkStatus
                        Case WorkStates.Progressing
                            .SectionName = "WorksStrings"
                            .KeyName = "AppInitializing"
                            NewStatus = .ReadKey
                            If NewStatus <> "" Then lblStatus.Text = NewStatus Else lblStatus.Text = "Initializing Fifa environment."
                        Case WorkStates.Completed
                            .SectionName = "WorksStrings"
                            .KeyName = "AppInitialized"
                            NewStatus = .ReadKey
                            If NewStatus <> "" Then lblStatus.Text = NewStatus Else lblStatus.Text = "Application succesfully initialized."
                    End Select
                Case AppStates.Loading
                    .KeyName = "Loading"
                    NewStatus = .ReadKey
                    If NewStatus <> "" Then lblStatus.Text = NewStatus Else lblStatus.Text = "Loading database..."
                Case AppStates.Writing
                    .KeyName = "Writing"
                    NewStatus = .ReadKey
                    If NewStatus <> "" Then lblStatus.Text = NewStatus Else lblStatus.Text = "Writing database..."
                Case AppStates.Connecting
                    .KeyName = "Connecting"
                    NewStatus = .ReadKey
                    If NewStatus <> "" Then lblStatus.Text = NewStatus Else lblStatus.Text = "Connecting..."
                Case AppStates.Closing
                    Select Case WorkStatus
                        Case WorkStates.Progressing
                            .KeyName = "Closing"
                            NewStatus = .ReadKey
                            If NewStatus <> "" Then lblStatus.Text = NewStatus Else lblStatus.Text = "Closing environment..."
                        Case WorkStates.Completed
                            .SectionName = "WorksStrings"
                            .KeyName = "AppReleased"
                            NewStatus = .ReadKey
                            If NewStatus <> "" Then lblStatus.Text = NewStatus Else lblStatus.Text = "Bye!"
                    End Select
                Case AppStates.Working
                    Select Case WorkStatus
                        Case WorkStates.Progressing
                            Select Case CurrentWorkName
                                Case WorkNames.DatabaseLoading
                                    .SectionName = "StatusStrings"
                                    .KeyName = "Loading"
                                    NewStatus = .ReadKey
                                    If NewStatus <> "" Then lblStatus.Text = NewStatus Else lblStatus.Text = "Loading database..."
                                Case WorkNames.DataMerging
                                    .SectionName = "WorksStrings"
                                    .KeyName = "DataMerging"
                                    NewStatus = .ReadKey
                                    If NewStatus <> "" Then lblStatus.Text = NewStatus Else lblStatus.Text = "Merging the chosen table..."
                                Case WorkNames.FilesChecking
                                    .SectionName = "WorksStrings"
                                    .KeyName = "FilesChecking"
                                    NewStatus = .ReadKey
                                    If NewStatus <> "" Then lblStatus.Text = NewStatus Else lblStatus.Text = "Analyzing loaded files..."
                                Case WorkNames.FilesInstallation
                                    .SectionName = "WorksStrings"
                                    .KeyName = "FilesInstallation"
                                    NewStatus = .ReadKey
                                    If NewStatus <> "" Then lblStatus.Text = NewStatus Else lblStatus.Text = "Installing files..."
                                Case WorkNames.IndexesRegeneration
                                    .SectionName = "WorksStrings"
                                    .KeyName = "IndexesRegeneration"
                                    NewStatus = .ReadKey
                                    If NewStatus <> "" Then lblStatus.Text = NewStatus Else lblStatus.Text = "Regenerating index files..."
                                Case WorkNames.PatchInstallation
                                    .SectionName = "WorksStrings"
                                    .KeyName = "PatchInstallation"
                                    NewStatus = .ReadKey
                                    If NewStatus <> "" Then lblStatus.Text = NewStatus Else lblStatus.Text = "Installing patch..."
                                Case WorkNames.AppUpdating
                                    .SectionName = "WorksStrings"
                                    .KeyName = "UpdatesDownload"
                                    NewStatus = .ReadKey
                                    If NewStatus <> "" Then lblStatus.Text = NewStatus Else lblStatus.Text = "Downloading updates..."
                                Case WorkNames.ScriptExecution
                                    .SectionName = "WorksStrings"
                                    .KeyName = "ScriptExecution"
                                    NewStatus = .ReadKey
                                    If NewStatus <> "" Then lblStatus.Text = NewStatus Else lblStatus.Text = "Executing script..."
                                Case Else
                                    .SectionName = "StatusStrings"
                                    .KeyName = "Working"
                                    NewStatus = .ReadKey
                                    If NewStatus <> "" Then lblStatus.Text = NewStatus Else lblStatus.Text = "Working..."
                            End Select
                        Case WorkStates.Completed
                            .SectionName = "StatusStrings"
                            .KeyName = "OperationCompleted"
                            NewStatus = .ReadKey
                            If NewStatus <> "" Then lblStatus.Text = NewStatus Else lblStatus.Text = "Operation completed."
                        Case WorkStates.Aborted
                            .KeyName = "OperationAborted"
                            NewStatus = .ReadKey
                            If NewStatus <> "" Then lblStatus.Text = NewStatus Else lblStatus.Text = "Operation aborted."
                        Case WorkStates.Canceled
                            .KeyName = "OperationCanceled"
                            NewStatus = .ReadKey
                            If NewStatus <> "" Then lblStatus.Text = NewStatus Else lblStatus.Text = "Operation interrupted by the user."
                        Case WorkStates.Failed
                            .KeyName = "OperationFailed"
                            NewStatus = .ReadKey
                            If NewStatus <> "" Then lblStatus.Text = NewStatus Else lblStatus.Text = "OperationFailed"
                    End Select
            End Select
        End With
        ' Forces an immediate repaint, so the new text appears even when the UI thread is blocked
        ' right after, as in the pause that follows in the status handler.
        lblStatus.Update()
    End Sub
    ''' <summary>
    ''' Pauses about 0.7 s (70 rounds of 10 ms) while pumping messages, so labels repaint and
    ''' flashing keeps running; clicks and other queued events are handled inside the pause and can
    ''' re-enter this form's handlers.
    ''' </summary>
    Protected Friend Sub WaitforLabelsShowing()
        For i As Integer = 1 To 70
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
    End Sub
#End Region
#Region " Eventi Form "
    ''' <summary>
    ''' Runs once for every AppStatus assignment and for every actual WorkStatus change.
    ''' SetStatusLabel comes first so the text matches the new state before the cursor, exit flag
    ''' and flashing are updated.
    ''' </summary>
    Private Sub i68FifaForm_ApplicationStatusChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ApplicationStatusChanged
        SetStatusLabel()
        ' Connecting has no case here, so entering it keeps whatever cursor the previous state
        ' set.
        Select Case AppStatus
            Case AppStates.Closing
                Me.Cursor = Cursors.AppStarting
            Case AppStates.Initializing
                Me.Cursor = Cursors.AppStarting
            Case AppStates.Loading
                Me.Cursor = Cursors.WaitCursor
            Case AppStates.Opening
                Me.Cursor = Cursors.AppStarting
            Case AppStates.Releasing
                Me.Cursor = Cursors.AppStarting
            Case AppStates.Waiting
                Me.Cursor = Cursors.Default
            Case AppStates.Working
                Me.Cursor = Cursors.WaitCursor
            Case AppStates.Writing
                Me.Cursor = Cursors.WaitCursor
        End Select
        If AppStatus = AppStates.Waiting Then
            CanExitApp = True
        Else
            CanExitApp = False
        End If
        ' Flashing marks work in progress: Opening and Waiting never flash, Closing flashes only
        ' once its work has finished, and the remaining states flash while WorkStatus is
        ' Progressing.
        Select Case AppStatus
            Case AppStates.Opening
                lblStatus.DisableFlashing()
            Case AppStates.Waiting
                lblStatus.DisableFlashing()
            Case AppStates.Closing
                If WorkStatus = WorkStates.Progressing Then
                    lblStatus.DisableFlashing()
                Else
                    lblStatus.EnableFlashing()
                End If
                ' Closing pauses in both branches so the closing or farewell text stays visible,
                ' but unlike the last branch it never returns AppStatus to Waiting.
                WaitforLabelsShowing()
            Case Else
                If WorkStatus = WorkStates.Progressing Then
                    lblStatus.EnableFlashing()
                Else
                    ' Finished work in any state other than Opening, Waiting or Closing shows its
                    ' result label for about 0.7 s. Assigning Waiting then raises this event
                    ' again, which restores the ready text, the default cursor and CanExitApp,
                    ' unless work started during the pause is still in progress.
                    lblStatus.DisableFlashing()
                    WaitforLabelsShowing()
                    If WorkStatus <> WorkStates.Progressing Then AppStatus = AppStates.Waiting
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Ends a drag; attached to the form and its labels so releasing the button over any of them
    ''' stops the move.
    ''' </summary>
    Protected Sub i68FifaForm_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp, lblSystem.MouseUp, lblVersion.MouseUp, lblUpdate.MouseUp, lblStatus.MouseUp
        MouseDragging = False
    End Sub
    ''' <summary>
    ''' Stores the cursor's offset from the window's top-left in screen coordinates, even when
    ''' dragging is off. Using Cursor.Position instead of e.Location keeps the offset the same
    ''' whether the press lands on the form or on a label, whose event coordinates are relative to
    ''' the label.
    ''' </summary>
    Protected Sub i68FifaForm_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseDown, lblUpdate.MouseDown, lblSystem.MouseDown, lblVersion.MouseDown, lblStatus.MouseDown
        If IsFormDraggingEnabled Then MouseDragging = True
        MouseX = Cursor.Position.X - Left
        MouseY = Cursor.Position.Y - Top
    End Sub
    ''' <summary>
    ''' Keeps the stored offset constant: form Left 100 and a press at screen X 150 give MouseX 50;
    ''' moving the cursor to X 200 then sets Left to 150.
    ''' </summary>
    Protected Sub i68FifaForm_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseMove, lblUpdate.MouseMove, lblSystem.MouseMove, lblVersion.MouseMove, lblStatus.MouseMove
        If MouseDragging Then
            Top = Cursor.Position.Y - MouseY
            Left = Cursor.Position.X - MouseX
        End If
    End Sub
#End Region
#End Region

#Region " Proprietà "
#Region " Generali "
    ''' <summary>
    ''' Every assignment raises ApplicationStatusChanged exactly once: directly while work is
    ''' progressing or when going to Waiting, otherwise through WorkStatus, which switches from a
    ''' finished state to Progressing and raises it itself. Example: with WorkStatus Completed,
    ''' setting Loading makes WorkStatus Progressing, the label reads the Loading text, the cursor
    ''' waits and the label flashes.
    ''' </summary>
    <System.ComponentModel.Category("Behavior")>
    <System.ComponentModel.DefaultValue(AppStates.Waiting)>
    <System.ComponentModel.Description("The current application status.")>
    Protected Property AppStatus As AppStates
        Get
            Return _AppStatus
        End Get
        Set(ByVal value As AppStates)
            _AppStatus = value
            ' Setting Waiting while work is still Progressing lands here too, leaving WorkStatus
            ' at Progressing.
            If WorkStatus = WorkStates.Progressing Then
                RaiseEvent ApplicationStatusChanged(Me, New EventArgs)
            ElseIf AppStatus <> AppStates.Waiting Then
                ' Starting any non-Waiting state marks work as progressing, so callers only need
                ' to set WorkStatus again to end the work.
                WorkStatus = WorkStates.Progressing
            Else
                ' Waiting with finished work reaches here, including the handler's own reset after
                ' its pause, which re-enters the handler while the outer call is still running.
                RaiseEvent ApplicationStatusChanged(Me, New EventArgs)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Raises nothing when the value is unchanged. ApplicationStatusChanged fires before
    ''' WorkStatusChanged, so for states handled by the handler's last branch, WorkStatusChanged
    ''' subscribers see AppStatus already reset to Waiting after the pause.
    ''' </summary>
    <System.ComponentModel.Category("Behavior")>
    <System.ComponentModel.DefaultValue(WorkStates.Completed)>
    <System.ComponentModel.Description("The current work status.")>
    Protected Property WorkStatus As WorkStates
        Get
            Return _WorkStatus
        End Get
        Set(ByVal value As WorkStates)
            If _WorkStatus <> value Then
                _WorkStatus = value
                RaiseEvent ApplicationStatusChanged(Me, New EventArgs)
                RaiseEvent WorkStatusChanged(Me, New EventArgs)
            End If
        End Set
    End Property
#End Region
#Region " Fifa "
    ''' <summary>
    ''' Shared across all instances; the event fires only on an actual change, and its sender is the
    ''' new language value, boxed, not a form.
    ''' </summary>
    <System.ComponentModel.Category("Fifa")>
    <System.ComponentModel.DefaultValue(AppLanguages.Eng)>
    <System.ComponentModel.Description("The current application language.")>
    Public Shared Property CurrentLanguage As AppLanguages
        Get
            Return _CurrentLanguage
        End Get
        Set(ByVal value As AppLanguages)
            If _CurrentLanguage <> value Then
                _CurrentLanguage = value
                RaiseEvent ApplicationLanguageChanged(_CurrentLanguage, New EventArgs)
            End If
        End Set
    End Property
    <System.ComponentModel.Category("Fifa")>
    <System.ComponentModel.DefaultValue(14)>
    <System.ComponentModel.Description("The version of the game this app was made for.")>
    Public Property GameVersionFor As i68FifaManager.GameVersions
    ''' <summary>
    ''' DefaultValue attributes in this region only guide the designer; auto-properties without an
    ''' initializer start at their type's default, False here, until set in code or by the designer.
    ''' </summary>
    <System.ComponentModel.Category("Fifa")>
    <System.ComponentModel.DefaultValue(True)>
    <System.ComponentModel.Description("The app require db working?")>
    Public Property IsDBWorkingEnabled As Boolean
    <System.ComponentModel.Category("Fifa")>
    <System.ComponentModel.DefaultValue(True)>
    <System.ComponentModel.Description("The app require revmod working?")>
    Public Shared Property IsRMWorkingEnabled As Boolean
    <System.ComponentModel.Category("Fifa")>
    <System.ComponentModel.DefaultValue(False)>
    <System.ComponentModel.Description("The app can work on other version of the game?")>
    Public Property IsGameVersionFree As Boolean
    <System.ComponentModel.Category("Fifa")>
    <System.ComponentModel.DefaultValue(True)>
    <System.ComponentModel.Description("The app can connect to the internet?")>
    Public Property IsNetWorkingEnabled As Boolean
#End Region
#Region " Window Style "
    <System.ComponentModel.Category("WindowStyle")>
    <System.ComponentModel.DefaultValue(True)>
    <System.ComponentModel.Description("The closing style of the form.")>
    Public Property FadeOut As Boolean
    <System.ComponentModel.Category("Appearance")>
    <System.ComponentModel.DefaultValue(3)>
    <System.ComponentModel.Description("The style of the form.")>
    Public Property FormStyle As FormStyles
    ''' <summary>
    ''' The only property in this group with an initializer, so dragging starts enabled; MouseDown
    ''' reads it on each press, so changing it takes effect on the next press.
    ''' </summary>
    <System.ComponentModel.Category("WindowStyle")>
    <System.ComponentModel.DefaultValue(True)>
    <System.ComponentModel.Description("The moving style of the form.")>
    Public Property IsFormDraggingEnabled As Boolean = True
#End Region
#Region " Sistema "
    <System.ComponentModel.Category("Behavior")>
    <System.ComponentModel.DefaultValue(False)>
    <System.ComponentModel.Description("A configuration file is present or not.")>
    Public Property HasConfigurationFile As Boolean
    ''' <summary>
    ''' The attribute carries the designer default only; the string starts as Nothing until
    ''' something assigns it.
    ''' </summary>
    <System.ComponentModel.Category("Sistema")>
    <System.ComponentModel.DefaultValue("64b")>
    <System.ComponentModel.Description("The OS architecture.")>
    Protected Friend Property SystemArchitecture As String
    <System.ComponentModel.Category("Sistema")>
    <System.ComponentModel.DefaultValue("Windows7")>
    <System.ComponentModel.Description("The OS version.")>
    Protected Friend Property SystemVersion As String
#End Region
#End Region
End Class
