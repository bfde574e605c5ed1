Imports System.Reflection

Namespace Global.TradEPermit

    ''' <summary>
    ''' Shared base of the explorers: lists the messages of its types; Edit opens the chosen one in its declaration
    ''' form, and with TaskName "Duplicate" the chosen one is saved again under a new job number.
    ''' </summary>
    Public Class frmPermitExplorer
        Inherits frmPermitList

        ''' <summary>
        ''' The field is kept so GetRows can show or hide the button each time the list is read.
        ''' </summary>
        Private btnDuplicate As Button

        Public Sub New(ByVal strTitle As String, ByVal ParamArray strMessageTypes() As String)
            MyBase.New(strTitle, strMessageTypes)
            ' Relaxed delegate conversion lets the parameterless DuplicateSelected and
            ' EditSelected serve as click and double-click handlers, and their return values are
            ' dropped. Buttons flow right to left, so from the right the order is Close,
            ' Duplicate, Edit.
            btnDuplicate = AddButton("&Duplicate", AddressOf DuplicateSelected)
            AddButton("&Edit", AddressOf EditSelected)
            AddHandler dgvList.CellDoubleClick, AddressOf EditSelected
        End Sub

        Protected Overrides Function GetRows() As DataTable
            ' This is checked on every refresh, so a TaskName set after construction takes effect
            ' at the next Bind_Controls.
            btnDuplicate.Visible = (TaskName = "Duplicate")
            Return MyBase.GetRows()
        End Function

        ''' <summary>Opens the chosen message in its declaration form; the list is read again when the form closes.</summary>
        Public Sub EditSelected()
            If SelectedRow Is Nothing Then Exit Sub
            Dim strMessageType As String = CStr(SelectedRow("Message_Type"))
            ' The record is loaded with the row's own User_ID, while the form is given
            ' DisplayUserID, the user that its audit entry is written for.
            Dim objDeclaration As Object = LoadDeclaration(CStr(SelectedRow("Job_Number")), DisplayCRNumber, CStr(SelectedRow("User_ID")), strMessageType)
            ' Using disposes the form once the modal ShowDialog returns.
            Using frmDeclaration As frmPermitDeclaration = NewDeclarationForm(objDeclaration)
                frmDeclaration.RecordType = "Edit"
                frmDeclaration.CRNumber = DisplayCRNumber
                frmDeclaration.UserID = DisplayUserID
                frmDeclaration.MailboxID = DisplayMailboxID
                frmDeclaration.MessageType = strMessageType
                ' The properties must be set before Bind_Controls, because it builds the window
                ' title from them.
                frmDeclaration.Bind_Controls()
                frmDeclaration.ShowDialog()
            End Using
            ' The list is read again whether the form was saved or closed, so a save shows up at
            ' once.
            Bind_Controls()
        End Sub

        ''' <summary>Saves a copy of the chosen message under a new job number and returns that number.</summary>
        Public Function DuplicateSelected() As String
            If SelectedRow Is Nothing Then Return ""
            Dim strMessageType As String = CStr(SelectedRow("Message_Type"))
            Dim objDeclaration As Object = LoadDeclaration(CStr(SelectedRow("Job_Number")), DisplayCRNumber, CStr(SelectedRow("User_ID")), strMessageType)
            ' The number is drawn before the copy is made. NewJobNumber throws when the account
            ' has no sequence range, and this method catches nothing, so that exception reaches
            ' the caller.
            Dim strJobNumber As String = NewJobNumber(DisplayCRNumber, DisplayUserID)
            ' The copy is built through a constructor taking job number, CR number and user ID,
            ' looked up at run time on the source's own type. A type without such a constructor
            ' makes CreateInstance throw.
            Dim objCopy As Object = Activator.CreateInstance(objDeclaration.GetType(), strJobNumber, DisplayCRNumber, DisplayUserID)
            CopyParts(objDeclaration, objCopy)
            ' These are set after CopyParts, so any job number or creation time it carried over
            ' from the source is replaced.
            objCopy.TradeNetMessage.JobNumber = strJobNumber
            objCopy.TradeNetMessage.DateCreated = Now
            objCopy.Save()
            Dim objReports As New CalnoRix.Reports.Reports
            ' SelectedRow is read here, before Bind_Controls replaces the grid's data, so the
            ' audit entry names the source row's job number.
            objReports.Write_Audit_Trail(DisplayCRNumber, DisplayUserID, strMessageType, "Duplicated " & CStr(SelectedRow("Job_Number")) & " as " & strJobNumber)
            Bind_Controls()
            Return strJobNumber
        End Function

        ''' <summary>The UC object of a message, read from the database: XXXDEC/PMT/DCI the declaration, XXXUPD/UPT the update.</summary>
        Public Shared Function LoadDeclaration(ByVal strJobNumber As String, ByVal strCRNumber As String, ByVal strUserID As String, ByVal strMessageType As String) As Object
            Dim objDeclaration As Object
            ' The first four characters choose the class. For example, "OUTUPD" gives "OUTU" and
            ' an OutwardUpdate. Any prefix not listed, including an empty or unknown type, gets a
            ' TranshipmentMovementUpdate.
            Select Case Mid(strMessageType, 1, 4)
                Case "IPTD", "IPTP"
                    objDeclaration = New TradEPermit.UC.InPayment
                Case "INPD", "INPP"
                    objDeclaration = New TradEPermit.UC.InNonPayment
                Case "OUTD", "OUTP"
                    objDeclaration = New TradEPermit.UC.Outward
                Case "TNPD", "TNPP"
                    objDeclaration = New TradEPermit.UC.TranshipmentMovement
                Case "COOD"
                    objDeclaration = New TradEPermit.UC.CertificateOfOrigin
                Case "IPTU"
                    objDeclaration = New TradEPermit.UC.InPaymentUpdate
                Case "INPU"
                    objDeclaration = New TradEPermit.UC.InNonPaymentUpdate
                Case "OUTU"
                    objDeclaration = New TradEPermit.UC.OutwardUpdate
                Case Else
                    objDeclaration = New TradEPermit.UC.TranshipmentMovementUpdate
            End Select
            ' LoadRecord is called late-bound with the job number, CR number, user ID and full
            ' message type.
            objDeclaration.LoadRecord(strJobNumber, strCRNumber, strUserID, strMessageType)
            Return objDeclaration
        End Function

        ''' <summary>The declaration form of a UC object; updates open in the plain base form.</summary>
        Public Shared Function NewDeclarationForm(ByVal objDeclaration As Object) As frmPermitDeclaration
            ' TypeOf also matches derived types, and the first match wins. Any other object, such
            ' as an update, gets the base form.
            If TypeOf objDeclaration Is TradEPermit.UC.InPayment Then Return New TradEPermit.InPayment.frmInPaymentDeclaration(objDeclaration)
            If TypeOf objDeclaration Is TradEPermit.UC.InNonPayment Then Return New TradEPermit.InNonPayment.frmInNonPaymentDeclaration(objDeclaration)
            If TypeOf objDeclaration Is TradEPermit.UC.Outward Then Return New TradEPermit.Outward.frmOutwardDeclaration(objDeclaration)
            If TypeOf objDeclaration Is TradEPermit.UC.TranshipmentMovement Then Return New TradEPermit.TranshipmentMovement.frmTranshipmentMovementDeclaration(objDeclaration)
            If TypeOf objDeclaration Is TradEPermit.UC.CertificateOfOrigin Then Return New TradEPermit.CertificateOfOrigin.frmCertificateOfOriginDeclaration(objDeclaration)
            Return New frmPermitDeclaration(objDeclaration)
        End Function

        ''' <summary>A new job number, drawn as an imported declaration draws it (CalnorixDataAdapter.CreateNewJobNumber).</summary>
        Public Shared Function NewJobNumber(ByVal strCRNumber As String, ByVal strUserID As String) As String
            Dim objAccount As New TradEConnectUC.Account(strUserID)
            objAccount.LoadRecord()
            ' A blank MailboxTypeForSequence stops here, before the adapter is asked for a number.
            If Len(objAccount.MailboxTypeForSequence.Trim) = 0 Then
                Throw New CalnoRix.Utilities.CalnoRixException("No sequence number range assigned to this account.  Please check Account Configuration.")
            End If
            Dim objAdapter As New TradEConnect.CalnorixDataAdapter
            objAdapter.Account = objAccount
            Return objAdapter.CreateNewJobNumber()
        End Function

        ''' <summary>Copies the fields and list entries of a declaration into another one (saved under its own keys).</summary>
        Public Shared Sub CopyParts(ByVal objFrom As Object, ByVal objTo As Object)
            ' The loop walks the source's runtime type, and the same PropertyInfo is used on the
            ' target, so the target must be of that type or derived from it.
            For Each objProperty As PropertyInfo In objFrom.GetType().GetProperties()
                Dim objValue As Object = objProperty.GetValue(objFrom, Nothing)
                ' Simple writable values are written over the target's, Nothing included.
                ' Read-only simple properties are skipped.
                If TradEPermit.UC.PermitRecord.IsSimple(objProperty.PropertyType) AndAlso objProperty.CanWrite Then
                    objProperty.SetValue(objTo, objValue, Nothing)
                ElseIf TypeOf objValue Is TradEPermit.UC.PermitRecord Then
                    CopyParts(objValue, objProperty.GetValue(objTo, Nothing))
                ElseIf TypeOf objValue Is IList Then
                    ' List entries are appended after any entries the target's list already has.
                    ' Properties that are neither simple, parts nor lists are not copied.
                    For Each objItem As Object In CType(objValue, IList)
                        CType(objProperty.GetValue(objTo, Nothing), IList).Add(objItem)
                    Next
                End If
            Next
        End Sub
    End Class
End Namespace
