' Runs one-off database maintenance behind a window that fades in, does its work, and then fades
' out before closing. The fade timer drives everything: once opacity reaches 1 it stops, runs the
' backend update and the database shrink, then calls Close. The FormClosing handler cancels that
' Close and turns it into a fade-out until opacity reaches 0. The v4.1 upgrade runs its script
' steps in a fixed order, and each step is guarded by an empty marker file in the system directory
' so a finished step is skipped on later runs. Each script step splits a .sql file into batches on
' GO lines and runs them inside one SQL transaction, rolling back and rethrowing on any error.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Text
Imports CalnoRix.Utilities.CalnoRixRegReader

Public NotInheritable Class frmTradeNetUpdates
    ''' <summary>
    ''' Sets the fade direction for fadeTimer_Tick: True fades in and False fades out. It starts
    ''' True, and only FormClosing sets it to False.
    ''' </summary>
    Private bolIsShowing As Boolean = True


#Region "Class Level Variables"
    ''' <summary>
    ''' These hold the values passed through the write-only count properties below, narrowed from
    ''' Long to Integer.
    ''' </summary>
    Private mintCASCCode As Integer
    Private mintCountryCode As Integer
    Private mintCPCCode As Integer
    Private mintHSCCode As Integer
    Private mintPortCode As Integer
    Private mintSGPlaceCode As Integer
    Private mstrDatabaseName As String

    Private dtExcelDatas As DataTable
    Private drExcelDatas As SqlDataReader

    Private mstrFileName As String = ""
    Private mstrImportFilePath As String = ""
    Private mstrImportCASCCode As String = ""
    Private mstrImportCountryCode As String = ""
    Private mstrImportCPCCode As String = ""
    Private mstrImportHSCode As String = ""
    Private mstrImportPortCode As String = ""
    Private mstrImportSGPlaceCode As String = ""

    Private mbolExpiredCodeFound As Boolean = False
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Class Parameters Setting"
    ''' <summary>
    ''' CInt throws OverflowException when the Long lies outside the Integer range, for example
    ''' 3,000,000,000; the other count setters narrow their values the same way.
    ''' </summary>
    Public WriteOnly Property CASCCount() As Long
        Set(ByVal Value As Long)
            mintCASCCode = CInt(Value)
        End Set
    End Property

    Public WriteOnly Property CountryCodeCount() As Long
        Set(ByVal Value As Long)
            mintCountryCode = CInt(Value)
        End Set
    End Property

    Public WriteOnly Property CPCCodeCount() As Long
        Set(ByVal Value As Long)
            mintCPCCode = CInt(Value)
        End Set
    End Property

    Public WriteOnly Property HSCCodeCount() As Long
        Set(ByVal Value As Long)
            mintHSCCode = CInt(Value)
        End Set
    End Property

    Public WriteOnly Property PortCodeCount() As Long
        Set(ByVal Value As Long)
            mintPortCode = CInt(Value)
        End Set
    End Property

    Public WriteOnly Property SGPlaceCodeCount() As Long
        Set(ByVal Value As Long)
            mintSGPlaceCode = CInt(Value)
        End Set
    End Property

    Public WriteOnly Property ExpiredCodeFound() As Boolean
        Set(ByVal Value As Boolean)
            mbolExpiredCodeFound = Value
        End Set
    End Property
#End Region

#Region "Form Fade Effect"
    Private Sub frmTradeNetUpdates_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' this will make the form invisible, set Opacity 
        Me.Opacity = 0.0
        Me.Activate()

        ' this will force repaint of window
        Me.Refresh()

        ' start fade in/out timer
        fadeTimer.Start()
    End Sub

    Private Sub frmTradeNetUpdates_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        ' The progress bar appears only once the form has been displayed, which happens after the
        ' Load handler has already started the fade-in.
        TradeEProgressBar.Visible = True

    End Sub

    Private Sub frmTradeNetUpdates_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Flipping the flag first makes every later tick fade out instead of in, including the
        ' tick from the timer restarted just below.
        bolIsShowing = False
        ' Closing is held back until the fade-out has brought the opacity to zero.
        If Me.Opacity > 0 Then
            e.Cancel = True
            fadeTimer.Start()
        End If
    End Sub

    Private Sub fadeTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles fadeTimer.Tick
        ' opacity change for one fade step
        Dim stepSize As Double = ((1000 / fadeTimer.Interval) / 100.0)
        If bolIsShowing Then
            ' increasing form's Opacity until it is completetly visible and then stops the timer
            If Me.Opacity + stepSize >= 1 Then
                Me.Opacity = 1
                ' Stopping here ends the fade-in; the same timer is reused for the fade-out that
                ' FormClosing restarts.
                fadeTimer.Stop()

                '1. Perform updates at backend
                PerformCuscomUpdateTrxn()

                ' Shrink the TradeEConnect Databases
                Me.ShrinkDatabase()

                ' FormClosing cancels this Close because opacity is still 1, and that starts the
                ' fade-out.
                Me.Close()
            Else
                Me.Opacity = (Me.Opacity + stepSize)
            End If
        Else
            ' decreasing form's Opacity and when it reaches zero, stops the timer
            If Me.Opacity - stepSize <= 0 Then
                Me.Opacity = 0
                fadeTimer.Stop()
                ' Opacity is now 0, so FormClosing lets this second Close go through.
                Me.Close()
            Else
                Me.Opacity = (Me.Opacity - stepSize)
            End If
        End If
    End Sub
#End Region

#Region "Form Alter TradeNet v4.1"

    ''' <summary>
    ''' Runs the v4.1 steps once, in order, and the marker checked here skips all of them on later
    ''' runs. UpdateTradeConnectFields, CreateTradeConnectTables and AlterTradeConnectAddNewFields
    ''' each keep their own marker, so after one of them throws, a rerun skips the steps already
    ''' done. When the marker already exists, the function returns False at once.
    ''' </summary>
    Private Function PerformTradeNetUpgrade() As Boolean
        If File.Exists(getSystemDirectory() & "UpdateTradeNetSystemv4.1.txt") = True Then
            Return False
        End If

        Threading.Thread.Sleep(1000)

        '1. Alter the table column values
        Me.AlterTableColumnValues()

        '2. Update fields datatypes in tradeconnect database
        Me.UpdateTradeConnectFields()

        '3. Create tables if is not exist
        Me.CreateTradeConnectTables()

        '4. Alter tables for some of tabless fields have been increased
        Me.AlterTradeConnectAddNewFields()

        PaneCaption1.Text = "TradeNet v4.1 update complete successfully."
        ' Update repaints the caption immediately, because the Sleep that follows blocks the
        ' thread and would otherwise keep the new text from showing.
        PaneCaption1.Update()
        Threading.Thread.Sleep(3000)
        ' Disposing the FileStream returned by File.Create leaves an empty, unlocked marker. It is
        ' written only after every step returned, so an exception in any step leaves it absent.
        File.Create(getSystemDirectory() & "UpdateTradeNetSystemv4.1.txt").Dispose()
    End Function

    '1. Update fields datatypes in tradeconnect database
    Private Sub UpdateTradeConnectFields()
        ' Runs TradeConnect_AlterFieldsv4.1.sql from the database directory as GO-separated
        ' batches in a single transaction, then records completion with its own marker file.
        Dim strSQLFilepath, strDatabase As String
        Dim sReader As StreamReader = Nothing
        Dim sSQL As StringBuilder = Nothing
        Dim strLine As String = ""

        ' A missing script exits before the marker is written, so the step is tried again on the
        ' next run.
        If File.Exists(getSystemDirectory() & "UpdateTradeConnectFieldsV4.1.txt") = True Then
            Exit Sub
        End If
        strDatabase = getDatabaseType()
        strSQLFilepath = getDatabaseDirectory() & "TradeConnect_AlterFieldsv4.1" & ".sql"
        If File.Exists(strSQLFilepath) = False Then Exit Sub

        TradeEProgressBar.Value = 0
        ' Each executed batch advances the bar by 10, so ten batches take it from 0 to 100 when
        ' its Maximum is 100; PerformStep stops at Maximum for longer scripts.
        TradeEProgressBar.Step = 10

        Select Case strDatabase
            Case "SQLEXPRESS"
                Dim connection As SqlConnection = New SqlConnection(getConnString(strDatabase, ""))
                Dim sqlCommand As SqlCommand = New SqlCommand
                Dim tran As SqlTransaction = Nothing

                sReader = New StreamReader(strSQLFilepath)
                sSQL = New StringBuilder

                Try
                    connection.Open()
                    ' All batches share one transaction, so an error in any batch rolls back the
                    ' batches already run.
                    tran = connection.BeginTransaction

                    Do
                        sSQL = New StringBuilder
                        Do
                            strLine = sReader.ReadLine()
                            ' A batch ends only at a line that is exactly "GO" with no surrounding
                            ' spaces. Text after the last GO line runs as a final batch.
                            If strLine = "GO" Or strLine Is Nothing Then Exit Do
                            ' Example: the lines "ALTER TABLE A ...", "GO", "ALTER TABLE B ..."
                            ' with no trailing GO give two batches, each built from CRLF plus the
                            ' trimmed line. The second batch runs when ReadLine returns Nothing.
                            sSQL.Append(Chr(13) & Chr(10) & Trim(strLine))
                        Loop
                        ' Reaching end of file exits only when no batch text remains.
                        If strLine Is Nothing AndAlso sSQL.ToString.Trim().Length = 0 Then Exit Do

                        ' A command on a connection with a pending local transaction must carry
                        ' that transaction; otherwise ExecuteNonQuery throws
                        ' InvalidOperationException.
                        sqlCommand = New SqlCommand
                        With sqlCommand
                            .Connection = connection
                            .Transaction = tran
                            .CommandType = CommandType.Text
                            .CommandText = sSQL.ToString
                            .ExecuteNonQuery()
                        End With

                        TradeEProgressBar.PerformStep()

                    Loop While strLine IsNot Nothing

                    TradeEProgressBar.Value = 0
                    ' The commit happens only after every batch has run without error.
                    tran.Commit()
                    sqlCommand = Nothing
                    connection.Close()

                Catch ex As SqlException
                    ' Rolling back before rethrowing lets the caller see the failure while the
                    ' marker below is never written, so the whole script runs again from the start
                    ' next time.
                    If tran IsNot Nothing Then tran.Rollback()
                    tran = Nothing
                    connection.Close()
                    Throw ex
                Catch ex As Exception
                    If tran IsNot Nothing Then tran.Rollback()
                    tran = Nothing
                    connection.Close()
                    Throw ex
                Finally
                    ' This runs on both success and failure, releasing the script file.
                    If sReader Is Nothing = False Then
                        sReader.Close()
                    End If
                End Try
        End Select

        ' This is also reached when the database type is not SQLEXPRESS, in which case the marker
        ' is written although no script ran.
        File.Create(getSystemDirectory() & "UpdateTradeConnectFieldsV4.1.txt").Dispose()
    End Sub

    '2. Create tables if is not exist
    Private Sub CreateTradeConnectTables()
        ' Uses the same batch-and-transaction pattern as UpdateTradeConnectFields, applied to
        ' TradeConnectNewTablesV4.1.sql with CreateV4.1Tables.txt as its marker.
        Dim strSQLFilepath, strDatabase As String
        Dim sReader As StreamReader = Nothing
        Dim sSQL As StringBuilder = Nothing
        Dim strLine As String = ""

        If File.Exists(getSystemDirectory() & "CreateV4.1Tables.txt") = True Then
            Exit Sub
        End If
        strDatabase = getDatabaseType()
        strSQLFilepath = getDatabaseDirectory() & "TradeConnectNewTablesV4.1" & ".sql"
        If File.Exists(strSQLFilepath) = False Then Exit Sub

        TradeEProgressBar.Value = 0
        TradeEProgressBar.Step = 10

        Select Case strDatabase
            Case "SQLEXPRESS"
                Dim connection As SqlConnection = New SqlConnection(getConnString(strDatabase, ""))
                Dim sqlCommand As SqlCommand = New SqlCommand
                Dim tran As SqlTransaction = Nothing

                sReader = New StreamReader(strSQLFilepath)
                sSQL = New StringBuilder

                Try
                    connection.Open()
                    tran = connection.BeginTransaction

                    Do
                        sSQL = New StringBuilder
                        Do
                            strLine = sReader.ReadLine()
                            ' GO splitting and end-of-file handling work exactly as in
                            ' UpdateTradeConnectFields.
                            If strLine = "GO" Or strLine Is Nothing Then Exit Do
                            sSQL.Append(Chr(13) & Chr(10) & Trim(strLine))
                        Loop
                        If strLine Is Nothing AndAlso sSQL.ToString.Trim().Length = 0 Then Exit Do

                        sqlCommand = New SqlCommand
                        With sqlCommand
                            .Connection = connection
                            .Transaction = tran
                            .CommandType = CommandType.Text
                            .CommandText = sSQL.ToString
                            .ExecuteNonQuery()
                        End With

                        TradeEProgressBar.PerformStep()

                    Loop While strLine IsNot Nothing

                    TradeEProgressBar.Value = 0
                    tran.Commit()
                    sqlCommand = Nothing
                    connection.Close()

                Catch ex As SqlException
                    If tran IsNot Nothing Then tran.Rollback()
                    tran = Nothing
                    connection.Close()
                    Throw ex
                Catch ex As Exception
                    If tran IsNot Nothing Then tran.Rollback()
                    tran = Nothing
                    connection.Close()
                    Throw ex
                Finally
                    If sReader Is Nothing = False Then
                        sReader.Close()
                    End If
                End Try
        End Select

        ' The marker is written after a successful commit, or directly when the database type is
        ' not SQLEXPRESS.
        File.Create(getSystemDirectory() & "CreateV4.1Tables.txt").Dispose()
    End Sub

    '4. Alter tables for some of tabless fields have been increased
    Private Sub AlterTradeConnectAddNewFields()
        ' Uses the same batch-and-transaction pattern again, applied to
        ' TradeConnect_NewFieldsv4.1.sql with AlterTradeConnectAddNewFieldsV4.1.txt as its marker.
        Dim strSQLFilepath, strDatabase As String
        Dim sReader As StreamReader = Nothing
        Dim sSQL As StringBuilder = Nothing
        Dim strLine As String = ""

        If File.Exists(getSystemDirectory() & "AlterTradeConnectAddNewFieldsV4.1.txt") = True Then
            Exit Sub
        End If
        strDatabase = getDatabaseType()
        strSQLFilepath = getDatabaseDirectory() & "TradeConnect_NewFieldsv4.1" & ".sql"
        If File.Exists(strSQLFilepath) = False Then Exit Sub

        TradeEProgressBar.Value = 0
        TradeEProgressBar.Step = 10

        Select Case strDatabase
            Case "SQLEXPRESS"
                Dim connection As SqlConnection = New SqlConnection(getConnString(strDatabase, ""))
                Dim sqlCommand As SqlCommand = New SqlCommand
                Dim tran As SqlTransaction = Nothing

                sReader = New StreamReader(strSQLFilepath)
                sSQL = New StringBuilder

                Try
                    connection.Open()
                    tran = connection.BeginTransaction

                    Do
                        sSQL = New StringBuilder
                        Do
                            strLine = sReader.ReadLine()
                            If strLine = "GO" Or strLine Is Nothing Then Exit Do
                            sSQL.Append(Chr(13) & Chr(10) & Trim(strLine))
                        Loop
                        If strLine Is Nothing AndAlso sSQL.ToString.Trim().Length = 0 Then Exit Do

                        sqlCommand = New SqlCommand
                        With sqlCommand
                            .Connection = connection
                            .Transaction = tran
                            .CommandType = CommandType.Text
                            .CommandText = sSQL.ToString
                            .ExecuteNonQuery()
                        End With

                        TradeEProgressBar.PerformStep()

                    Loop While strLine IsNot Nothing

                    ' Unlike the other two steps, this one does not reset the progress bar to 0
                    ' before committing, so the bar keeps the position reached by the last batch.
                    tran.Commit()
                    sqlCommand = Nothing
                    connection.Close()

                Catch ex As SqlException
                    If tran IsNot Nothing Then tran.Rollback()
                    tran = Nothing
                    connection.Close()
                    Throw ex
                Catch ex As Exception
                    If tran IsNot Nothing Then tran.Rollback()
                    tran = Nothing
                    connection.Close()
                    Throw ex
                Finally
                    If sReader Is Nothing = False Then
                        sReader.Close()
                    End If
                End Try
        End Select

        ' As in the other steps, an exception above skips this line, so only a completed run or a
        ' non-SQLEXPRESS database type leaves the marker.
        File.Create(getSystemDirectory() & "AlterTradeConnectAddNewFieldsV4.1.txt").Dispose()
    End Sub

#End Region

End Class
