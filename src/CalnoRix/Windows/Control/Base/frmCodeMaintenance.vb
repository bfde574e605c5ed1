Imports System.Reflection
Imports CalnoRix.Utilities

Namespace Global.CalnoRix.Windows.Control.Base

    ''' <summary>
    ''' The plain edit form of a code-table record: a label and a box per field (a check box for an indicator), Save
    ''' and Cancel. A record whose key fields are blank is new: Save calls its Save(); otherwise its key fields are
    ''' read-only and Save calls its Update(). A date left blank is stored as CalnoRixConstant.MinDate.
    ''' </summary>
    Public Class frmCodeMaintenance
        Inherits Form

        ''' <summary>
        ''' The record is read and written only through reflection and CallByName. Any object whose
        ''' properties match the given names and which has Save and Update methods can be edited
        ''' here.
        ''' </summary>
        Protected mobjRecord As Object
        ''' <summary>
        ''' Decided once, in the constructor, from the key fields. SaveRecord uses it to choose Save
        ''' or Update, and AddField uses it to lock key boxes.
        ''' </summary>
        Protected mbolNewRecord As Boolean
        Private mtlpFields As New TableLayoutPanel
        ''' <summary>
        ''' Each entry pairs an input control with the object and property it writes back to. The
        ''' object is the record, or the part of it given to AddField, so a derived form can edit
        ''' fields of a part through the same Save path.
        ''' </summary>
        Private mobjFields As New List(Of KeyValuePair(Of System.Windows.Forms.Control, KeyValuePair(Of Object, PropertyInfo)))
        Protected WithEvents btnSave As New Button
        Protected WithEvents btnCancel As New Button

        ''' <summary>Shows the record's fields (all its read/write properties, or those named in strProperties).</summary>
        Public Sub New(ByVal strTitle As String, ByVal objRecord As Object, ByVal strKeyProperties() As String, Optional ByVal strProperties() As String = Nothing)
            Dim pnlButtons As New FlowLayoutPanel
            mobjRecord = objRecord
            mbolNewRecord = True
            For Each strKey As String In strKeyProperties
                ' One non-blank key is enough to make the record an edit. For keys Code and Name
                ' with Code "A1" and Name "", the form opens as Edit. Convert.ToString turns
                ' Nothing into "", so a key that was never set counts as blank.
                If Len(Trim(Convert.ToString(CallByName(objRecord, strKey, CallType.Get)))) > 0 Then mbolNewRecord = False
            Next
            If mbolNewRecord Then
                Text = strTitle & " - Add"
            Else
                Text = strTitle & " - Edit"
            End If
            StartPosition = FormStartPosition.CenterParent
            Size = New Size(560, 520)
            MinimizeBox = False
            MaximizeBox = False
            mtlpFields.Dock = DockStyle.Fill
            mtlpFields.AutoScroll = True
            mtlpFields.ColumnCount = 2
            ' Labels take a fixed 190-pixel column and the input boxes share the rest of the
            ' width.
            mtlpFields.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 190))
            mtlpFields.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
            pnlButtons.Dock = DockStyle.Bottom
            ' The buttons flow from the right edge leftwards. Cancel, added first, sits at the far
            ' right and Save just left of it.
            pnlButtons.FlowDirection = FlowDirection.RightToLeft
            pnlButtons.Height = 34
            btnSave.Text = "&Save"
            btnSave.Name = "btnSave"
            btnCancel.Text = "&Cancel"
            ' With DialogResult set on the button, a click on Cancel closes a modal form with
            ' DialogResult.Cancel without any handler. The record then keeps whatever values it
            ' had, because values are copied into it only in btnSave_Click.
            btnCancel.DialogResult = DialogResult.Cancel
            pnlButtons.Controls.AddRange(New System.Windows.Forms.Control() {btnCancel, btnSave})
            Controls.Add(mtlpFields)
            ' The fields panel (Fill) is added before the button row (Bottom). The button row is
            ' therefore docked first, and the fields take the space above it.
            Controls.Add(pnlButtons)
            ' Enter presses Save and Esc presses Cancel from any field.
            AcceptButton = btnSave
            CancelButton = btnCancel
            For Each objProperty As PropertyInfo In objRecord.GetType().GetProperties()
                If strProperties Is Nothing Then
                    ' With no name list, properties declared on TradEConnectUC.BusinessBase itself
                    ' are left out, so only the record type's own fields get rows.
                    If objProperty.DeclaringType Is GetType(TradEConnectUC.BusinessBase) Then Continue For
                ElseIf Array.IndexOf(strProperties, objProperty.Name) < 0 Then
                    Continue For
                End If
                ' Read-only properties and indexed properties get no row, because their values
                ' could not be written back on Save.
                If objProperty.CanWrite AndAlso objProperty.GetIndexParameters().Length = 0 Then
                    ' A property counts as a key when its name is in strKeyProperties. AddField
                    ' then makes its box read-only when the record is not new.
                    AddField(objRecord, objProperty, Array.IndexOf(strKeyProperties, objProperty.Name) >= 0)
                End If
            Next
        End Sub

        ''' <summary>Adds a row for one property of objTarget (the record or a part of it).</summary>
        Protected Sub AddField(ByVal objTarget As Object, ByVal objProperty As PropertyInfo, Optional ByVal bolKey As Boolean = False)
            Dim ctlField As System.Windows.Forms.Control
            Dim lblField As New Label
            ' The current value fills the box, so an edit starts from what the record holds.
            Dim objValue As Object = objProperty.GetValue(objTarget, Nothing)
            If objProperty.PropertyType Is GetType(Boolean) Then
                ctlField = New CheckBox
                ' CBool turns Nothing into False, so an unset indicator shows unchecked.
                CType(ctlField, CheckBox).Checked = CBool(objValue)
            ElseIf objProperty.PropertyType Is GetType(String) OrElse objProperty.PropertyType Is GetType(Date) _
                    OrElse objProperty.PropertyType Is GetType(Double) OrElse objProperty.PropertyType Is GetType(Integer) Then
                Dim strText As String = Convert.ToString(objValue)
                ' Dates on or before MinDate show as an empty box. Save turns an empty date box
                ' back into MinDate, so a blank date survives a round trip unchanged.
                If TypeOf objValue Is Date AndAlso CDate(objValue) <= CalnoRixConstant.MinDate Then strText = ""
                ctlField = New TextBox
                ctlField.Text = strText
                ctlField.Dock = DockStyle.Fill
                ' Key fields of an existing record cannot be typed into; a new record's keys can
                ' be. A Boolean key gets a check box, and that check box stays editable in both
                ' cases.
                CType(ctlField, TextBox).ReadOnly = bolKey And Not mbolNewRecord
            Else
                ' Properties of any other type, such as Decimal, Long or an enumeration, get no
                ' row and are never written back.
                Exit Sub
            End If
            ' The name is "txt" plus the property name, even for a check box, so a property can be
            ' looked up by name.
            ctlField.Name = "txt" & objProperty.Name
            lblField.Text = objProperty.Name
            lblField.AutoSize = True
            lblField.Anchor = AnchorStyles.Left
            mtlpFields.Controls.Add(lblField)
            ' With two columns, the panel fills row by row. Each label lands in column 0 and its
            ' box in column 1 of the same row.
            mtlpFields.Controls.Add(ctlField)
            ' The field is remembered here so btnSave_Click can convert the control's value to the
            ' property's type and write it back to the same object.
            mobjFields.Add(New KeyValuePair(Of System.Windows.Forms.Control, KeyValuePair(Of Object, PropertyInfo))(ctlField, New KeyValuePair(Of Object, PropertyInfo)(objTarget, objProperty)))
        End Sub

        ''' <summary>Copies the boxes into the record, then saves (new) or updates it; a fault is shown and keeps the form open.</summary>
        Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
            Try
                For Each objField As KeyValuePair(Of System.Windows.Forms.Control, KeyValuePair(Of Object, PropertyInfo)) In mobjFields
                    Dim objProperty As PropertyInfo = objField.Value.Value
                    Dim objValue As Object
                    If TypeOf objField.Key Is CheckBox Then
                        objValue = CType(objField.Key, CheckBox).Checked
                    ElseIf objProperty.PropertyType Is GetType(Date) Then
                        If Trim(objField.Key.Text) = "" Then
                            ' An empty date box stores MinDate, the value AddField shows as blank.
                            objValue = CalnoRixConstant.MinDate
                        Else
                            ' CDate reads the text with the current culture's date format. Text it
                            ' cannot read throws, and the catch shows the message while the form
                            ' stays open.
                            objValue = CDate(objField.Key.Text)
                        End If
                    ElseIf objProperty.PropertyType Is GetType(String) Then
                        ' Text is trimmed before it is stored, so spaces around a typed value are
                        ' not saved.
                        objValue = Trim(objField.Key.Text)
                    ElseIf Trim(objField.Key.Text) = "" Then
                        ' An empty numeric box becomes zero of the property's own type: 0.0 for
                        ' Double, 0 for Integer.
                        objValue = CTypeDynamic("0", objProperty.PropertyType)
                    Else
                        ' The text is converted with Visual Basic's conversion rules for the
                        ' property's type. Text that cannot be read as that type throws, and the
                        ' message box shows why.
                        objValue = CTypeDynamic(objField.Key.Text, objProperty.PropertyType)
                    End If
                    ' Fields are written one at a time in row order. If a later field fails to
                    ' convert, the earlier ones are already set on the record, but nothing is
                    ' saved.
                    objProperty.SetValue(objField.Value.Key, objValue, Nothing)
                Next
                ' Reached only when every field converted. If SaveRecord throws, the catch shows
                ' the error, and DialogResult and Close are skipped, so the user can correct the
                ' fields and press Save again.
                SaveRecord()
                ' Setting DialogResult to OK lets the caller of ShowDialog tell a saved record
                ' from a cancelled one.
                DialogResult = DialogResult.OK
                Close()
            Catch objException As Exception
                MessageBox.Show("TradEConnect Error: " & objException.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>Saves a new record, updates an edited one.</summary>
        Protected Overridable Sub SaveRecord()
            ' Overridable so a derived form can save in its own way. The default calls the
            ' record's Save or Update by name, and a record without the method throws into
            ' btnSave_Click's catch.
            If mbolNewRecord Then
                CallByName(mobjRecord, "Save", CallType.Method)
            Else
                CallByName(mobjRecord, "Update", CallType.Method)
            End If
        End Sub
    End Class
End Namespace
