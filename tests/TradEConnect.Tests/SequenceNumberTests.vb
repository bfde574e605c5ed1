Imports TradEConnectUC

''' <summary>Job numbers drawn from a company's sequence ranges as CreateNewJobNumber (frmMain.11, pnlMain) draws them.</summary>
Public Class SequenceNumberTests
    Public Sub New()
        TradEConnectDC.DBHelper.EnsureDatabase()
    End Sub

    ' The steps of CreateNewJobNumber: load the range, continue today's count or restart at the start, store it.
    Private Function CreateNewJobNumber(ByVal strCRNumber As String, ByVal strMailboxTypeForSequence As String) As String
        Dim objSeq As New SequenceNumber(strCRNumber, strMailboxTypeForSequence)
        Dim intSequence As Integer
        objSeq.LoadRecord()
        If objSeq.PermitSequenceDate = Date.Now.Date Then
            intSequence = objSeq.PermitSequence + 1
        Else
            objSeq.PermitSequenceDate = Date.Now.Date
            intSequence = objSeq.PermitStartSequence
        End If
        objSeq.PermitSequence = intSequence
        objSeq.Update()
        Return Date.Now.ToString("yyyyMMdd") & intSequence.ToString("0000")
    End Function

    ' The steps of CreateSequenceRange for two of its ranges.
    Private Sub CreateSequenceRange(ByVal strCRNumber As String)
        For Each objRange As Object() In {New Object() {"SEQRANGE_B", 1, 500}, New Object() {"SEQRANGE_C", 501, 1000}}
            Dim objSeq As New SequenceNumber()
            objSeq.CompanyCRNumber = strCRNumber
            objSeq.SequenceRangeType = CStr(objRange(0))
            objSeq.PermitStartSequence = CInt(objRange(1))
            objSeq.PermitEndSequence = CInt(objRange(2))
            objSeq.Save()
        Next
    End Sub

    <Fact>
    Public Sub DrawsJobNumbersFromTheAccountsRange()
        Dim strCRNumber As String = Guid.NewGuid().ToString("N")
        Assert.Equal(0, New SequenceNumbers(True, strCRNumber).Count)
        CreateSequenceRange(strCRNumber)
        Assert.Equal(2, New SequenceNumbers(True, strCRNumber).Count)

        Dim strToday As String = Date.Now.ToString("yyyyMMdd")
        Assert.Equal(strToday & "0501", CreateNewJobNumber(strCRNumber, "SEQRANGE_C"))
        Assert.Equal(strToday & "0502", CreateNewJobNumber(strCRNumber, "SEQRANGE_C"))
        Assert.Equal(strToday & "0001", CreateNewJobNumber(strCRNumber, "SEQRANGE_B"))

        ' A count stored on an earlier day restarts at the range's start.
        Dim objSeq As New SequenceNumber(strCRNumber, "SEQRANGE_C")
        objSeq.LoadRecord()
        objSeq.PermitSequenceDate = Date.Now.Date.AddDays(-1)
        objSeq.Update()
        Assert.Equal(strToday & "0501", CreateNewJobNumber(strCRNumber, "SEQRANGE_C"))

        ' A range the company does not have is refused.
        Assert.Throws(Of CalnoRix.Utilities.CalnoRixException)(Function() CreateNewJobNumber(strCRNumber, "SEQRANGE_D"))
    End Sub
End Class
