Namespace Global.TradEPermit

    ''' <summary>
    ''' Shared base of the update references: lists the approved permits of one kind; the chosen one is opened as a new
    ''' update (amendment or refund) under a new job number, its declaration copied from the permit.
    ''' </summary>
    Public Class frmPermitReference
        Inherits frmPermitList

        ''' <summary>
        ''' This is both the button caption and the kind of update. "Refund" selects indicator RFD,
        ''' and any other value selects AMD.
        ''' </summary>
        Private mstrUpdateType As String

        Public Sub New(ByVal strTitle As String, ByVal strUpdateType As String, ByVal strPermitType As String)
            ' The permit type is the list's only message type, so only permits of that type are
            ' listed, and by default only this user's.
            MyBase.New(strTitle, strPermitType)
            mstrUpdateType = strUpdateType
            ' For example, "Refund" gives "&Refund", with R as its access key.
            AddButton("&" & strUpdateType, AddressOf OpenUpdate)
            AddHandler dgvList.CellDoubleClick, AddressOf OpenUpdate
        End Sub

        ''' <summary>Builds the update of the chosen permit (indicator AMD or RFD) and opens it; returns it.</summary>
        Public Function OpenUpdate() As Object
            If SelectedRow Is Nothing Then Return Nothing
            Dim strPermitJobNumber As String = CStr(SelectedRow("Job_Number"))
            ' For example, a permit of type "OUTPMT" gives "OUTUPD".
            Dim strMessageType As String = Mid(CStr(SelectedRow("Message_Type")), 1, 3) & "UPD"
            ' The job number is drawn before the form opens, whether or not the update is later
            ' saved.
            Dim strJobNumber As String = frmPermitExplorer.NewJobNumber(DisplayCRNumber, DisplayUserID)
            Dim objUpdate As Object
            Select Case Mid(strMessageType, 1, 3)
                Case "IPT"
                    objUpdate = New TradEPermit.UC.InPaymentUpdate(strJobNumber, DisplayCRNumber, DisplayUserID)
                Case "INP"
                    objUpdate = New TradEPermit.UC.InNonPaymentUpdate(strJobNumber, DisplayCRNumber, DisplayUserID)
                Case "OUT"
                    objUpdate = New TradEPermit.UC.OutwardUpdate(strJobNumber, DisplayCRNumber, DisplayUserID)
                Case Else
                    objUpdate = New TradEPermit.UC.TranshipmentMovementUpdate(strJobNumber, DisplayCRNumber, DisplayUserID)
            End Select
            ' For example, InPaymentUpdate gives "InPayment". CallByName then reads the property
            ' of that name on the update, which is the declaration it holds, and the indicator
            ' below is set on the property named "InPaymentUpdate".
            Dim strKind As String = Replace(objUpdate.GetType().Name, "Update", "")
            Dim objDeclaration As Object = CallByName(objUpdate, strKind, CallType.Get)
            ' The permit is loaded under the row's own user and message type, and its fields are
            ' copied into the update's declaration.
            frmPermitExplorer.CopyParts(frmPermitExplorer.LoadDeclaration(strPermitJobNumber, DisplayCRNumber, CStr(SelectedRow("User_ID")), CStr(SelectedRow("Message_Type"))), objDeclaration)
            ' These are set after the copy, so the permit's job number, type, status and date do
            ' not carry over. The permit's job number becomes PreviousPermitNumber.
            objDeclaration.TradeNetMessage.JobNumber = strJobNumber
            objDeclaration.TradeNetMessage.MessageType = strMessageType
            objDeclaration.TradeNetMessage.MessageStatus = ""
            objDeclaration.TradeNetMessage.DateCreated = Now
            objDeclaration.Header.MessageType = strMessageType
            objDeclaration.Header.PreviousPermitNumber = strPermitJobNumber
            Dim strIndicator As String = "AMD"
            If mstrUpdateType = "Refund" Then
                strIndicator = "RFD"
            End If
            CallByName(objUpdate, strKind & "Update", CallType.Get).UpdateIndicatorCode = strIndicator
            ' The update opens in the base form as a New record, not through NewDeclarationForm.
            Using frmUpdate As New frmPermitDeclaration(objUpdate)
                frmUpdate.UpdateType = mstrUpdateType
                frmUpdate.RecordType = "New"
                frmUpdate.CRNumber = DisplayCRNumber
                frmUpdate.UserID = DisplayUserID
                frmUpdate.MailboxID = DisplayMailboxID
                frmUpdate.MessageType = strMessageType
                frmUpdate.Bind_Controls()
                frmUpdate.ShowDialog()
            End Using
            ' The update is returned whether or not the user saved it.
            Return objUpdate
        End Function
    End Class
End Namespace
