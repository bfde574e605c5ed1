Imports System.Reflection

Namespace Global.TradEPermit

    ''' <summary>
    ''' Shared base of the explorers: lists the messages of its types; Edit opens the chosen one in its declaration
    ''' form, and with TaskName "Duplicate" the chosen one is saved again under a new job number.
    ''' </summary>
    Public Class frmPermitExplorer
        Inherits frmPermitList

        Private btnEdit As Button
        Private btnDuplicate As Button

        Public Sub New(ByVal strTitle As String, ByVal ParamArray strMessageTypes() As String)
            MyBase.New(strTitle, strMessageTypes)
            btnDuplicate = AddButton("&Duplicate", Sub(s, e) DuplicateSelected())
            btnEdit = AddButton("&Edit", Sub(s, e) EditSelected())
            AddHandler dgvList.CellDoubleClick, Sub(s, e) If TaskName = "Duplicate" Then DuplicateSelected() Else EditSelected()
        End Sub

        Protected Overrides Function GetRows() As DataTable
            btnDuplicate.Visible = (TaskName = "Duplicate")
            Return MyBase.GetRows()
        End Function

        ''' <summary>Opens the chosen message in its declaration form; the list is read again when the form closes.</summary>
        Public Sub EditSelected()
            If SelectedRow Is Nothing Then Exit Sub
            Dim strMessageType As String = CStr(SelectedRow("Message_Type"))
            Dim objDeclaration As Object = LoadDeclaration(CStr(SelectedRow("Job_Number")), DisplayCRNumber, DisplayUserID, strMessageType)
            Using frmDeclaration As frmPermitDeclaration = NewDeclarationForm(objDeclaration)
                frmDeclaration.RecordType = "Edit"
                frmDeclaration.CRNumber = DisplayCRNumber
                frmDeclaration.UserID = DisplayUserID
                frmDeclaration.MailboxID = DisplayMailboxID
                frmDeclaration.MessageType = strMessageType
                frmDeclaration.Bind_Controls()
                ShowDeclaration(frmDeclaration)
            End Using
            Bind_Controls()
        End Sub

        ''' <summary>Saves a copy of the chosen message under a new job number and returns that number.</summary>
        Public Function DuplicateSelected() As String
            If SelectedRow Is Nothing Then Return ""
            Dim objDeclaration As Object = LoadDeclaration(CStr(SelectedRow("Job_Number")), DisplayCRNumber, DisplayUserID, CStr(SelectedRow("Message_Type")))
            Dim strJobNumber As String = NewJobNumber(DisplayCRNumber, DisplayUserID)
            SetJobNumber(objDeclaration, strJobNumber, 0)
            objDeclaration.Save()
            Dim objReports As New CalnoRix.Reports.Reports
            objReports.Write_Audit_Trail(DisplayCRNumber, DisplayUserID, CStr(SelectedRow("Message_Type")), "Duplicated " & CStr(SelectedRow("Job_Number")) & " as " & strJobNumber)
            Bind_Controls()
            Return strJobNumber
        End Function

        ''' <summary>Shows a declaration form modally; tests replace this to stand in for the user.</summary>
        Public Shared ShowDeclaration As Action(Of frmPermitDeclaration) = Sub(f) f.ShowDialog()

        ''' <summary>The UC object of a message type (XXXDEC/PMT/DCI: the declaration; XXXUPD/UPT: the update), read from the database.</summary>
        Public Shared Function LoadDeclaration(ByVal strJobNumber As String, ByVal strCRNumber As String, ByVal strUserID As String, ByVal strMessageType As String) As Object
            Dim objDeclaration As Object
            Select Case Left(strMessageType, 4)
                Case "IPTD", "IPTP" : objDeclaration = New TradEPermit.UC.InPayment
                Case "INPD", "INPP" : objDeclaration = New TradEPermit.UC.InNonPayment
                Case "OUTD", "OUTP" : objDeclaration = New TradEPermit.UC.Outward
                Case "TNPD", "TNPP" : objDeclaration = New TradEPermit.UC.TranshipmentMovement
                Case "COOD" : objDeclaration = New TradEPermit.UC.CertificateOfOrigin
                Case "IPTU" : objDeclaration = New TradEPermit.UC.InPaymentUpdate
                Case "INPU" : objDeclaration = New TradEPermit.UC.InNonPaymentUpdate
                Case "OUTU" : objDeclaration = New TradEPermit.UC.OutwardUpdate
                Case Else : objDeclaration = New TradEPermit.UC.TranshipmentMovementUpdate
            End Select
            objDeclaration.LoadRecord(strJobNumber, strCRNumber, strUserID, strMessageType)
            Return objDeclaration
        End Function

        ''' <summary>The declaration form of a UC object; updates open in the update form.</summary>
        Public Shared Function NewDeclarationForm(ByVal objDeclaration As Object) As frmPermitDeclaration
            If TypeOf objDeclaration Is TradEPermit.UC.InPayment Then Return New TradEPermit.InPayment.frmInPaymentDeclaration(objDeclaration)
            If TypeOf objDeclaration Is TradEPermit.UC.InNonPayment Then Return New TradEPermit.InNonPayment.frmInNonPaymentDeclaration(objDeclaration)
            If TypeOf objDeclaration Is TradEPermit.UC.Outward Then Return New TradEPermit.Outward.frmOutwardDeclaration(objDeclaration)
            If TypeOf objDeclaration Is TradEPermit.UC.TranshipmentMovement Then Return New TradEPermit.TranshipmentMovement.frmTranshipmentMovementDeclaration(objDeclaration)
            If TypeOf objDeclaration Is TradEPermit.UC.CertificateOfOrigin Then Return New TradEPermit.CertificateOfOrigin.frmCertificateOfOriginDeclaration(objDeclaration)
            Return New frmPermitDeclaration(objDeclaration)
        End Function

        ''' <summary>A new job number drawn as a new declaration draws it (ClordDataAdapter.CreateNewJobNumber).</summary>
        Public Shared Function NewJobNumber(ByVal strCRNumber As String, ByVal strUserID As String) As String
            Dim objAccount As New TradEConnectUC.Account
            objAccount.CRNumber = strCRNumber
            objAccount.UserID = strUserID
            objAccount.LoadRecord()
            If Len(objAccount.MailboxTypeForSequence.Trim) = 0 Then
                Throw New CalnoRix.Utilities.CalnoRixException("No sequence number range assigned to this account.  Please check Account Configuration.")
            End If
            Dim objAdapter As New ClordDataAdapter
            objAdapter.Account = objAccount
            Return objAdapter.CreateNewJobNumber()
        End Function

        ''' <summary>Puts a job number on the object and every part of it that carries one.</summary>
        Public Shared Sub SetJobNumber(ByVal objPart As Object, ByVal strJobNumber As String, ByVal intDepth As Integer)
            If objPart Is Nothing OrElse intDepth > 4 Then Exit Sub
            For Each objProperty As PropertyInfo In objPart.GetType().GetProperties()
                If objProperty.GetIndexParameters().Length > 0 Then Continue For
                If objProperty.Name = "JobNumber" AndAlso objProperty.CanWrite Then
                    objProperty.SetValue(objPart, strJobNumber, Nothing)
                ElseIf objProperty.PropertyType.IsClass AndAlso objProperty.PropertyType IsNot GetType(String) Then
                    Dim objValue As Object = objProperty.GetValue(objPart, Nothing)
                    If TypeOf objValue Is IList Then
                        For Each objItem As Object In CType(objValue, IList)
                            SetJobNumber(objItem, strJobNumber, intDepth + 1)
                        Next
                    ElseIf objValue IsNot Nothing AndAlso objValue.GetType().Namespace = "TradEPermit.UC" Then
                        SetJobNumber(objValue, strJobNumber, intDepth + 1)
                    End If
                End If
            Next
        End Sub
    End Class
End Namespace
