Imports System.Data
Imports System.Reflection
Imports System.Windows.Forms
Imports CalnoRix.Utilities
Imports TradEConnectDC

' Forms of several test classes must not run at once (Mono's WinForms keeps one message loop), so the classes run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Code updates from spreadsheets: frmCodeUpdates' check of a picked sheet.</summary>
<Collection("Forms")>
Public Class CodeUpdatesTests
    Friend Shared Function DataFile(ByVal strName As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", strName)
    End Function

    ''' <summary>The stand-in web host's site (stubs/WebHost/site), which serves the live code update's sheets.</summary>
    Friend Shared Function SiteFolder() As String
        Return Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "WebHost", "site"))
    End Function

    Friend Shared Function CodesFile(ByVal strName As String) As String
        Return Path.Combine(SiteFolder(), "www.codeupdates.example", "tradenet", "codes", strName)
    End Function

    Friend Shared Function Member(ByVal objForm As Object, ByVal strName As String) As Object
        Return objForm.GetType().GetField(strName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(objForm)
    End Function

    <Fact>
    Public Sub VerifyRefusesASheetWithWrongHeaders()
        Using frm As New frmCodeUpdates
            Dim objVerify As MethodInfo = GetType(frmCodeUpdates).GetMethod("fn_VerifyExcelDataFile", BindingFlags.NonPublic Or BindingFlags.Instance)
            Assert.False(CBool(objVerify.Invoke(frm, New Object() {DataFile("WrongHeaders.xls")})))
        End Using
    End Sub
End Class
