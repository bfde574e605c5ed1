' Starts the application by enabling visual styles and running a new frmMain, disposes the form's
' designer components, and can repoint the SQLite configuration's communication directory to an
' MHAccess folder beside the executable.
#Region " Imports "

Imports System.IO
Imports System.Data.OleDb 'for access database connection
Imports System.Data.SqlClient 'for sql database connection 
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.ComponentModel
Imports TradEPermit.UC
Imports TradEPermit.CertificateOfOrigin
Imports TradEConnectDC
Imports System.Configuration
Imports System.Net.Sockets
Imports HelperLibrary

#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only for database type "SQLite" with tecsystem.db3 present; otherwise execution
    ''' reaches End Function and returns False.
    ''' </summary>
    Protected Shared Function UpdateSystemConfigForUSBTradeNet() As Boolean
        Dim strDatabaseType As String = CalnoRix.Utilities.CalnoRixRegReader.getDatabaseType
        Select Case strDatabaseType
            Case "SQLite"
                If File.Exists(My.Application.Info.DirectoryPath & "\Database\tecsystem.db3") Then
                    Dim objConfiguration = New TradEConnectUC.Configuration(AppPublicVariables.pstrCRNumber)
                    objConfiguration.LoadRecord()
                    Dim strPath As String
                    If Not objConfiguration.CommunicationDirectory Is Nothing Then strPath = objConfiguration.CommunicationDirectory
                    Dim thisPath As String = Path.GetFullPath(My.Application.Info.DirectoryPath)
                    ' Trimming trailing separators keeps exactly one backslash: "C:\App\" and
                    ' "C:\App" both give "C:\App\MHAccess\".
                    strPath = thisPath.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & "\" & "MHAccess\"
                    objConfiguration.CommunicationDirectory = strPath
                    objConfiguration.Update()
                    Return True
                End If
        End Select
    End Function

    Shared Sub Main()
        ' Visual styles must be enabled before any control is created, hence before frmMain is
        ' constructed.
        System.Windows.Forms.Application.EnableVisualStyles()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.Run(New frmMain)
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is False on finalizer calls, when managed components must not be touched.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
#Region " Windows Form Designer generated cod "

#End Region

End Class
