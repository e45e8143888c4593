Option Explicit On
Option Strict On

Imports System.IO

''' <summary>
''' Application class, that configures and starts the application
''' </summary>
''' <remarks></remarks>
Public Class TipTapApplication
    Inherits BaseErrorMessage

    Private m_frmSplash As FormSplashScreen

    Sub New()
        Me.ClearError()
    End Sub

    ''' <summary>
    ''' Starts TAPI, loads the CallHistory 
    ''' and starts the Main Window
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Run(ByVal Args() As String)
        Dim frmTipTap As FormTipTap = Nothing
        Dim sds As TipTap.Configuration.Settings.DataSourceItem
        Dim sStartCmd As String = String.Empty
        Dim sStartCmdParam1 As String = String.Empty
        Dim sStartCmdParam2 As String = String.Empty
        Me.ClearError()
        Me.PrintStatusOnSplashScreen(TipTapApplicationRes.TxtLoadingConfiguration)

        ' Only the first three arguments are used and any extra ones are ignored. With no
        ' arguments, or Nothing, all three stay empty and no start command runs.
        If Args IsNot Nothing Then
            Select Case Args.Length
                Case 0
                Case 1
                    sStartCmd = Args(0)
                Case 2
                    sStartCmd = Args(0)
                    sStartCmdParam1 = Args(1)
                Case Else
                    sStartCmd = Args(0)
                    sStartCmdParam1 = Args(1)
                    sStartCmdParam2 = Args(2)
            End Select
        End If
        'get config file name.
        'Attention: value contains only filename and extension
        Dim sCfgFile As String = "config.xml"
        ' Prefix for the backup of the migrated file, giving "Old_config.xml" in the TipTap2
        ' folder.
        Dim sCfgBackupPrefix As String = "Old_"
        Dim sCallHistoryFile As String = "callhistory.mdb"
        Dim sCallHistoryTable As String = "TBL_TipTap_CallHistory"
        ' Gives ApplicationData\<CompanyName>\<ProductName>; the settings and the call history
        ' database both live here.
        Dim sAppPath As String = System.IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData), Application.CompanyName)

        sAppPath = System.IO.Path.Combine(sAppPath, Application.ProductName)

        'seek for the old config file, added TipTap version 2.x 
        Dim sOldAppPath As String = System.IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData), Application.CompanyName)
        sOldAppPath = System.IO.Path.Combine(sOldAppPath, "TipTap2")
        ' Migration runs only while the new folder has no config.xml, so it never overwrites
        ' current settings.
        If System.IO.File.Exists(System.IO.Path.Combine(sOldAppPath, sCfgFile)) And Not System.IO.File.Exists(System.IO.Path.Combine(sAppPath, sCfgFile)) Then
            'copy a old config file to the new TipTap folder
            Try
                'is the TipTap folder exists
                If Not System.IO.Directory.Exists(sAppPath) Then
                    'no create the new TipTap app folder
                    System.IO.Directory.CreateDirectory(sAppPath)
                End If
                ' The new folder gets its copy before the old file is renamed, so a failure here
                ' leaves the old file in place.
                System.IO.File.Copy(System.IO.Path.Combine(sOldAppPath, sCfgFile), System.IO.Path.Combine(sAppPath, sCfgFile))
                ' File.Move throws if the target exists, so an earlier backup is removed first.
                If System.IO.File.Exists(System.IO.Path.Combine(sOldAppPath, sCfgBackupPrefix & sCfgFile)) Then
                    System.IO.File.Delete(System.IO.Path.Combine(sOldAppPath, sCfgBackupPrefix & sCfgFile))
                End If
                System.IO.File.Move(System.IO.Path.Combine(sOldAppPath, sCfgFile), System.IO.Path.Combine(sOldAppPath, sCfgBackupPrefix & sCfgFile))
            Catch ex As Exception
                'any unexpected error occured
                MsgBox(String.Format(TipTapApplicationRes.ErrorWhileGettingOldTipTap2ConfigFile, System.IO.Path.Combine(sOldAppPath, sCfgFile)) & vbNewLine & ex.Message & vbNewLine & TipTapApplicationRes.MsgYouMayHaveToValidateTheTipTapPreferences, MsgBoxStyle.Information)
            End Try
        End If
        'loads the configuration
        ModuleMain.g_Configuration = TipTap.Configuration.TipTapConfiguration.Load(System.IO.Path.Combine(sAppPath, sCfgFile))
        'if the speeddiallist is necessary
        If ModuleMain.g_Configuration.SpeedDialList.Count <> ModuleMain.g_Configuration.SpeedDialList.MaxCount Then
            ' A list whose count differs from MaxCount is rebuilt with Reset.
            ModuleMain.g_Configuration.SpeedDialList.Reset()
        End If
        'check the existing columns for the listviews of the forms
        ModuleMain.g_Configuration.CheckColumns()

        'initialize call history, this need a little time
        Me.PrintStatusOnSplashScreen(TipTapApplicationRes.TxtLoadingCallHistory)

        'initialize Telephony Routine
        ModuleMain.g_Tapi = New TapiManager()
        ' When TAPI fails, nothing else is loaded and Run returns.
        If ModuleMain.g_Tapi.HasAnError Then
            ModuleMain.g_Tapi.ShowError()
        Else
            ' The loop repeats only after the database file is deleted for re-creation, or when
            ' the main form closes with DialogResult.Retry. Every other path leaves it.
            Do While True
                'create and verifies the CallHistory file 
                ModuleMain.g_CallHistory = New CallHistoryManager(System.IO.Path.Combine(sAppPath, sCallHistoryFile), sCallHistoryTable)
                'if there a error returned?
                If ModuleMain.g_CallHistory.HasAnError Then
                    'yes, shows it to the user
                    ModuleMain.g_CallHistory.ShowError()

                    'ask the user to comfort or not to delete the database and to retry the re creation
                    '!!!attention: here is the worthy point to can go into a endless loop!!!
                    If MsgBox(TipTapApplicationRes.MsgTryToRecreateDatabase, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                        'yes, the user comfort to try to delete the Callhistory database and to re create it.
                        Try
                            ' On the next pass, CallHistoryManager creates the database again from
                            ' scratch.
                            System.IO.File.Delete(System.IO.Path.Combine(sAppPath, sCallHistoryFile))
                        Catch ex As Exception
                            'any unexpected error
                            Me.SetError(ex, TipTapApplicationRes.ErrorWhileDeletingCallHistoryFile, System.IO.Path.Combine(sAppPath, sCallHistoryFile))
                            Me.ShowError()
                            Exit Do
                        End Try

                    Else
                        'no, the user don't comfort to try re create database, than can't work without a CallHistory database! Exit!
                        Exit Do
                    End If
                Else
                    'no, there are no error returned by create the CallHistory and verifies the database this means: ready to run
                    ModuleMain.g_CallHistory.Load()
                    ' A failed Load ends the run without offering to re-create the database.
                    If ModuleMain.g_CallHistory.HasAnError Then
                        ModuleMain.g_CallHistory.ShowError()
                        Exit Do
                    End If
                    'loads the user interface
                    Me.PrintStatusOnSplashScreen(TipTapApplicationRes.TxtLoadingSurface)
                    Try
                        ' The form variable outlives each pass, so on a Retry pass the previous
                        ' form is closed and replaced.
                        If frmTipTap Is Nothing Then

                            frmTipTap = New FormTipTap()
                        Else
                            frmTipTap.Close()
                            frmTipTap = Nothing
                            frmTipTap = New FormTipTap()
                        End If
                    Catch ex As Exception
                        Me.SetError(ex, TipTapApplicationRes.ErrorWhileLoadingSurface)
                        Me.ShowError()
                        Exit Do
                    End Try

                    'initialize the Listview
                    frmTipTap.Init_ListViews()

                    ' The ListView must be assigned before ShowInListView fills it.
                    ModuleMain.g_CallHistory.ListView = frmTipTap.lvCallHistory

                    'load the CallHistory data from the database and shows it in the ListView
                    ModuleMain.g_CallHistory.ShowInListView()
                    ' Sorting is applied after the rows are loaded.
                    frmTipTap.SetSorting(frmTipTap.lvCallHistory, ModuleMain.g_Configuration.LVCallHistory.SortColumnName, ModuleMain.g_Configuration.LVCallHistory.SortDirection)

                    'create serach cache
                    Me.PrintStatusOnSplashScreen(TipTapApplicationRes.TxtLoadingSearchCache)

                    ModuleMain.g_CallSearch = New CallSearchManager()
                    ModuleMain.g_CallSearch.Reset()
                    ModuleMain.g_CallSearch.ListView = frmTipTap.lvCallSearch
                    ' Only ACT sources are filled and other types are skipped. An error is shown
                    ' but does not stop the remaining sources.
                    For Each sds In ModuleMain.g_Configuration.DataSourceList
                        Select Case sds.Type
                            Case Configuration.TipTapDataSourceType.ACT
                                ModuleMain.g_CallSearch.FillWithACTData(sds.Name, sds.Connection, sds.DataQuery, sds.Tag)
                        End Select
                        If ModuleMain.g_CallSearch.HasAnError Then
                            ModuleMain.g_CallSearch.ShowError()
                        End If
                    Next
                    'select the first CallHistory ListView item
                    If frmTipTap.lvCallHistory.Items.Count > 0 Then
                        frmTipTap.lvCallHistory.Items(0).Selected = True
                    End If
                    'show the total call counts
                    frmTipTap.UpdateCountPanels()

                    'do the optionially start option!
                    If Not String.IsNullOrEmpty(sStartCmd) Then
                        ' The start command is cleared after it runs, so a Retry pass does not run
                        ' it again.
                        frmTipTap.DoCommand(sStartCmd, sStartCmdParam1, sStartCmdParam2, True)
                        sStartCmd = String.Empty
                        sStartCmdParam1 = String.Empty
                    End If

                    ' The splash is hidden while the main form runs. PrintStatusOnSplashScreen
                    ' shows it again.
                    ModuleMain.g_frmSplashScreen.Visible = False

                    'execute the user interface
                    Try
                        ' Mono's DoEvents takes the loop's quit message when the form is closed while it runs
                        ' (a command handed on by a second start closes the form, then DoCommand's status line
                        ' calls DoEvents), and a quit posted to the closed form's window is dropped: each time the
                        ' loop goes idle with the form gone, the quit is posted again without the form, since a
                        ' DoEvents still running can take it too.
                        Dim oContext As New ApplicationContext(frmTipTap)
                        Dim oEndWithoutForm As EventHandler = Sub(sender, e)
                                                                  If frmTipTap.IsDisposed Then
                                                                      oContext.MainForm = Nothing
                                                                      oContext.ExitThread()
                                                                  End If
                                                              End Sub
                        AddHandler System.Windows.Forms.Application.Idle, oEndWithoutForm
                        System.Windows.Forms.Application.Run(oContext)
                        RemoveHandler System.Windows.Forms.Application.Idle, oEndWithoutForm
                    Catch ex As Exception
                        Me.SetError(ex, TipTapApplicationRes.ErrorWhileExecutingTipTap)
                        ' The exception detail is cleared, so only the restart message is shown.
                        Me.ClearError()
                        Me.SetError(TipTapApplicationRes.MsgTipTapMustBeReStartet)
                        Me.ShowError()
                        Exit Do
                    End Try
                    'unexpected error verifies database or loading user interface? no?, than ended normal
                    'save actually settings
                    Me.PrintStatusOnSplashScreen(TipTapApplicationRes.TxtSaveConfiguration)

                    ' Settings are saved only when Application.Run returns normally; the error
                    ' exits above skip this.
                    ModuleMain.g_Configuration.Save(System.IO.Path.Combine(sAppPath, sCfgFile))

                    ModuleMain.g_CallSearch = Nothing
                    ' The database is disconnected before a Retry pass opens it again.
                    ModuleMain.g_CallHistory.Disconnect()
                    ModuleMain.g_CallHistory = Nothing

                    If frmTipTap.DialogResult <> DialogResult.Retry Then
                        Exit Do
                    Else
                        'do a GarbageCollection and reinit the objects and controls
                        Me.PrintStatusOnSplashScreen(TipTapApplicationRes.TxtExecutingGarbageCollection)
                        System.GC.Collect()
                    End If
                End If
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Maximum is set before Value, so any CurrentValue from 0 to MaxValue is accepted. The
    ''' defaults give 0 of 100.
    ''' </summary>
    Private Sub PrintStatusOnSplashScreen(ByVal Message As String, Optional ByVal CurrentValue As Integer = 0, Optional ByVal MaxValue As Integer = 100)
        If ModuleMain.g_frmSplashScreen IsNot Nothing Then
            If Not ModuleMain.g_frmSplashScreen.IsDisposed Then
                If Not ModuleMain.g_frmSplashScreen.Visible Then
                    ModuleMain.g_frmSplashScreen.Visible = True
                End If
                ModuleMain.g_frmSplashScreen.ProgressBar.Maximum = MaxValue
                ModuleMain.g_frmSplashScreen.ProgressBar.Value = CurrentValue
                ModuleMain.g_frmSplashScreen.PrintStatus(Message)
            Else
                MsgBox("Splash is disposed.")
            End If
        End If
    End Sub

End Class
