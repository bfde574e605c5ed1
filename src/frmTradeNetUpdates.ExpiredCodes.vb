' Deletes expired rows from six code tables in the local database, writing the SQL for SQL Server
' Express or SQLite depending on the database type read through CLordRegReader. The form's
' captions and progress bar are reset first so the user sees maintenance begin, and a completion
' caption is shown briefly at the end. Database errors are caught inside each branch, so the
' completion caption appears whether or not the deletes ran.
Imports System.IO.Directory
Imports System.Environment
Imports System.Data.SqlClient
Imports CLord.Utilities.NumberFormatter
Imports CLord.Utilities
Imports TradEConnect.TradeNetMessenger
Imports TradEPermit.InPayment.SharedFunctions
Imports TradEPermit.InNonPayment.SharedFunctions
Imports TradEPermit.TranshipmentMovement.SharedFunctions
Imports TradEPermit.Outward.SharedFunctions
Imports TradEPermit.InPaymentUpdate.SharedFunctions
Imports TradEPermit.InNonPaymentUpdate.SharedFunctions
Imports TradEPermit.TranshipmentMovementUpdate.SharedFunctions
Imports TradEPermit.OutwardUpdate.SharedFunctions
Imports TradEPermit.Refund.SharedFunctions
Imports TradEPermit.Cancel.SharedFunctions
Imports TradEConnect.TradeNetUpdates.SharedFunctions
Imports TradEPermit.CCP.SharedFunctions
Imports TradEPermit.Shortcut.SharedFunctions
Imports CLord.Utilities.DateValidator

Partial Public NotInheritable Class frmTradeNetUpdates
    Inherits System.Windows.Forms.Form

#Region "Methods"

    ''' <summary>
    ''' Runs on the calling thread and blocks it during the deletes and the closing pause; database
    ''' errors never escape it because each branch catches them.
    ''' </summary>
    Private Function PerformDeleteExpiredCode() As Boolean
        Dim nowTime As DateTime = Now
        Dim fromSystemDate As System.DateTime = New DateTime(nowTime.Year, Now.Month, Now.Day, 0, 0, 0)
        ' The SQL Server cutoff is the last second of the current day, so a row that expires at
        ' any earlier time today already counts as expired. For example, an expiry at 10:00 today
        ' is below 23:59:59 today, so the row is removed.
        Dim toSystemDate As System.DateTime = New DateTime(Now.Year, Now.Month, Now.Day, 23, 59, 59)


        ' Update makes each caption repaint at once; otherwise the blocking database work that
        ' follows would delay the redraw until the method returns.
        PaneCaption3.Caption = "CUSCOM Code Maintenance Activity Begin..."
        PaneCaption3.Update()
        PaneCaption1.Caption = "Maintenance update in progress, Please wait..."
        PaneCaption1.Update()
        TradeEProgressBar.Value = 0 'restart the progress bar for the next task
        TradeEProgressBar.Step = 10

        Dim sqlStmt As String
        ' Only "SQLEXPRESS" and "SQLite" have branches; any other value skips every delete but
        ' still ends with the completion caption.
        Dim databaseType As String = CLordRegReader.getDatabaseType()

        Dim msSQLexpressDataSet As New DataSet
        Select Case databaseType
            Case "SQLEXPRESS"
                Dim connString As String = CLordRegReader.getConnString(databaseType, "")
                Try
                    ' All six deletes run as one batch on one connection. A row is kept if its
                    ' expiry year begins with "19" or "99": the years 1900 and 9999 give "19" and
                    ' "99", so those rows survive. The year 2020 gives "20", so that row is
                    ' deleted once it is past the cutoff.
                    sqlStmt = "delete from ttec_casc_product_code_link_hs " _
                            + "where ExpiryDate < @SystemDate " _
                            + "and substring(convert(varchar(20),year(ExpiryDate)),1,2) not in ('19','99') " _
                            + "; delete from ttec_country_code where ExpiryDate < @SystemDate " _
                            + "and substring(convert(varchar(20),year(ExpiryDate)),1,2) not in ('19','99')" _
                            + "; delete from ttec_customs_procedure_code_link_hs where ExpiryDate < @SystemDate " _
                            + "and substring(convert(varchar(20),year(ExpiryDate)),1,2) not in ('19','99')" _
                            + "; delete from ttec_harmonise_system_code where ExpiryDate < @SystemDate " _
                            + "and substring(convert(varchar(20),year(ExpiryDate)),1,2) not in ('19','99')" _
                            + "; delete from ttec_international_port_code where ExpiryDate < @SystemDate " _
                            + "and substring(convert(varchar(20),year(ExpiryDate)),1,2) not in ('19','99')" _
                            + "; delete from ttec_singapore_place_code where ExpiryDate < @SystemDate " _
                            + "and substring(convert(varchar(20),year(ExpiryDate)),1,2) not in ('19','99')" _
                            + "; "

                    Using conn As New System.Data.SqlClient.SqlConnection(connString)
                        Using cmd As New System.Data.SqlClient.SqlCommand(sqlStmt, conn)
                            conn.Open()
                            cmd.Parameters.AddWithValue("@SystemDate", toSystemDate)
                            cmd.ExecuteNonQuery()
                        End Using
                    End Using
                Catch ex As Exception
                    ' Errors are logged only when the current Windows user is in the
                    ' Administrators role; for anyone else they are dropped silently.
                    If (My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator)) Then
                        CLordExceptionEvent.LogNoPrompt(ex)
                    End If
                End Try

            Case "SQLite"
                Dim connString As String = CLordRegReader.getConnString(databaseType, "")
                Try
                    ' Here the cutoff is SQLite's 'now', the current UTC moment, rather than the
                    ' end of the local day used in the SQL Server branch. The year test is the
                    ' same, applied to the first two characters of strftime('%Y', ExpiryDate).
                    sqlStmt = "delete from ttec_casc_product_code_link_hs " _
                            + "where ExpiryDate < strftime('%Y-%m-%d %H-%M-%f','now') " _
                            + "and substr(strftime('" + "%Y" + "',ExpiryDate),1,2) not in ('19','99')" _
                            + "; delete from ttec_country_code where ExpiryDate < strftime('%Y-%m-%d %H-%M-%f','now') " _
                            + "and substr(strftime('" + "%Y" + "',ExpiryDate),1,2) not in ('19','99')" _
                            + "; delete from ttec_customs_procedure_code_link_hs where ExpiryDate < strftime('%Y-%m-%d %H-%M-%f','now') " _
                            + "and substr(strftime('" + "%Y" + "',ExpiryDate),1,2) not in ('19','99')" _
                            + "; delete from ttec_harmonise_system_code where ExpiryDate < strftime('%Y-%m-%d %H-%M-%f','now') " _
                            + "and substr(strftime('" + "%Y" + "',ExpiryDate),1,2) not in ('19','99')" _
                            + "; delete from ttec_international_port_code where ExpiryDate < strftime('%Y-%m-%d %H-%M-%f','now') " _
                            + "and substr(strftime('" + "%Y" + "',ExpiryDate),1,2) not in ('19','99')" _
                            + "; delete from ttec_singapore_place_code where ExpiryDate < strftime('%Y-%m-%d %H-%M-%f','now') " _
                            + "and substr(strftime('" + "%Y" + "',ExpiryDate),1,2) not in ('19','99')" _
                            + "; "

                    Using conn As New System.Data.SQLite.SQLiteConnection(connString)
                        Using cmd As New System.Data.SQLite.SQLiteCommand(sqlStmt, conn)
                            conn.Open()
                            cmd.Parameters.AddWithValue("@SystemDate", toSystemDate)
                            cmd.ExecuteNonQuery()
                        End Using
                    End Using
                Catch ex As Exception
                    ' Same administrator-only logging as the SQL Server branch.
                    If (My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator)) Then
                        CLordExceptionEvent.LogNoPrompt(ex)
                    End If
                End Try


        End Select


        ' Reached after either branch, even when an exception was caught, so this caption reports
        ' that the step ended, not that it succeeded.
        PaneCaption1.Caption = "Maintenance update completed."
        PaneCaption1.Update()
        ' Holds the UI thread for 200 ms so the completion caption stays readable before the
        ' caller moves on.
        System.Threading.Thread.Sleep(200)

    End Function


#End Region



End Class
