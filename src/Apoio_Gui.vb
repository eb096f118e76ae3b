' Shared helpers for a Gizmox WebGUI forms layer: checking that a DataGridView's columns match an
' enum, setting cell tooltips, validating grid cells, text boxes and combo boxes, and binding data
' to combo controls. Every CheckWith overload follows one pattern: clear the old error, test the
' current text with a Regex or a Validates delegate, set the error message only on failure, and
' return the result so callers can combine several checks. Every FillCombo overload rejects a null
' target, null data or an empty display field before it assigns members and then the data source.
Imports Gizmox.WebGUI.Forms
Imports System.Text.RegularExpressions


Public Class Gui

#Region " Apoios Verificações "

    ''' <summary>
    ''' Compares each column's Name with the enum member name whose numeric value equals the
    ''' column's Index. Only the type of e is used, never its value. For example, if column 2 is
    ''' named "Preco" but enum value 2 is "Qtd", one mismatch line is added. An index with no enum
    ''' member gives Nothing, which counts as a mismatch when the column name is not empty.
    ''' </summary>
    Public Shared Sub VerifyGridColAgainstEnum(ByVal grid As Gizmox.WebGUI.Forms.DataGridView, ByVal e As [Enum])
        Dim found = False
        Dim msg = New Text.StringBuilder()

        msg.AppendLine("A enumeração das colunas não está sincronizada com a DataGridView.")
        msg.AppendLine("Confirme que a ordem e os nomes na enumeração são os mesmos das colunas da DataGridView.")

        For Each col As Gizmox.WebGUI.Forms.DataGridViewColumn In grid.Columns
            If col.Name <> [Enum].GetName(e.GetType(), col.Index) Then
                found = True
                msg.AppendLine("Valor encontrado: " & [Enum].GetName(e.GetType(), col.Index) & ", valor esperado: " & col.Name)
            End If
        Next

        ' The exception is raised only after the loop ends, so its message lists every mismatched
        ' column rather than only the first.
        If found Then
            Throw New FormatException(msg.ToString())
        End If
    End Sub

#End Region

#Region " Apoio Edição "

    ''' <summary>
    ''' Sets a fixed "delete record" tooltip by delegating to AddToolTipToGridCell, so delete-button
    ''' cells all share the same text.
    ''' </summary>
    Public Shared Sub AddApagarToolTipToButtonCell(gridCell As Gizmox.WebGUI.Forms.DataGridViewCell)
        AddToolTipToGridCell(gridCell, "Apagar Registo")
    End Sub

    Public Shared Sub AddToolTipToGridCell(gridCell As Gizmox.WebGUI.Forms.DataGridViewCell, toolTip As String)
        gridCell.ToolTipText = toolTip
    End Sub

#End Region

#Region " Apoios Validacao "

    ''' <summary>
    ''' Callers in this class always pass the control's text as a String; return True to accept the
    ''' value.
    ''' </summary>
    Public Delegate Function Validates(value As Object) As Boolean

    ''' <summary>
    ''' The cell's FormattedValue is converted with ToString, so a cell whose formatted value is
    ''' Nothing raises NullReferenceException. Regex.Match succeeds if the pattern occurs anywhere
    ''' unless the pattern is anchored; for example, \d+ accepts "ab12".
    ''' </summary>
    Public Shared Function CheckWith(ByVal gridCell As Gizmox.WebGUI.Forms.DataGridViewCell, ByVal theRegEx As Regex, ByVal errorStr As String) As Boolean
        Dim myMatch As Match

        ' Clear previous error. 
        gridCell.ErrorText = String.Empty

        myMatch = theRegEx.Match(gridCell.FormattedValue.ToString)
        If myMatch.Success = False Then
            ' Set the ErrorText property for feedback.  
            gridCell.ErrorText = errorStr
        End If

        Return myMatch.Success
    End Function
    Public Shared Function CheckWith(ByVal theField As Gizmox.WebGUI.Forms.TextBox, ByVal theRegEx As Regex, ByVal errorStr As String, ByVal provider As Gizmox.WebGUI.Forms.ErrorProvider) As Boolean
        Dim myMatch As Match

        ' Clearing first means a field that failed earlier but now passes loses its old message.
        provider.SetError(theField, String.Empty)

        myMatch = theRegEx.Match(theField.Text)
        If myMatch.Success = False Then
            provider.SetError(theField, errorStr)
        End If

        Return myMatch.Success
    End Function

    ''' <summary>
    ''' Same flow as the Regex overload, but the test is an arbitrary delegate, which allows checks
    ''' such as ranges or lookups that a pattern cannot express.
    ''' </summary>
    Public Shared Function CheckWith(ByVal theField As Gizmox.WebGUI.Forms.TextBox, ByVal theValidator As Validates, ByVal errorStr As String, provider As Gizmox.WebGUI.Forms.ErrorProvider) As Boolean
        Dim retVal As Boolean

        provider.SetError(theField, String.Empty)
        retVal = theValidator(theField.Text)
        If retVal = False Then
            provider.SetError(theField, errorStr)
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Validates the combo's displayed Text, not its SelectedValue, so typed text and the shown
    ''' item are what get checked.
    ''' </summary>
    Public Shared Function CheckWith(ByVal theField As Gizmox.WebGUI.Forms.ComboBox, ByVal theValidator As Validates, ByVal errorStr As String, provider As Gizmox.WebGUI.Forms.ErrorProvider) As Boolean
        Dim retVal As Boolean

        provider.SetError(theField, String.Empty)
        retVal = theValidator(theField.Text)
        If retVal = False Then
            provider.SetError(theField, errorStr)
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Grid-cell counterpart of the delegate overloads; the error appears through the cell's
    ''' ErrorText instead of an ErrorProvider.
    ''' </summary>
    Public Shared Function CheckWith(theCell As Gizmox.WebGUI.Forms.DataGridViewCell, theValidator As Validates, errorStr As String) As Boolean
        Dim retVal As Boolean

        ' Clear previous error.
        theCell.ErrorText = String.Empty

        retVal = theValidator(theCell.FormattedValue.ToString)
        If retVal = False Then
            ' Set the ErrorText property for feedback.  
            theCell.ErrorText = errorStr
        End If

        Return retVal
    End Function

#End Region

#Region " Apoios DataBinding "

    ''' <summary>
    ''' An empty displayField is reported as ArgumentNullException too. An empty or Nothing
    ''' valueField is not an error; the combo keeps its previous ValueMember.
    ''' </summary>
    Public Shared Sub FillCombo(myCombo As Gizmox.WebGUI.Forms.ComboBox, _
                                myData As DataTable, _
                                displayField As String, _
                                valueField As String)
        '
        ' Sanity Checks
        '
        If myCombo Is Nothing Then
            Throw New ArgumentNullException("myCombo", "No ComboBox assigned.")
        End If
        If myData Is Nothing Then
            Throw New ArgumentNullException("myData", "No Data to fill the ComboBox.")
        End If
        If String.IsNullOrEmpty(displayField) Then
            Throw New ArgumentNullException("displayField", "No field to list in the ComboBox.")
        End If
        ' Detaching the old source before changing DisplayMember and ValueMember, then binding the
        ' new table last, makes the binding use the new member names. The other overloads skip
        ' this reset.
        myCombo.DataSource = Nothing
        myCombo.DisplayMember = displayField
        If String.IsNullOrEmpty(valueField) = False Then
            myCombo.ValueMember = valueField
        End If
        myCombo.DataSource = myData
    End Sub

    ''' <summary>
    ''' Same checks and order as the DataTable overload, except that the existing DataSource is not
    ''' cleared before the members change.
    ''' </summary>
    Public Shared Sub FillCombo(myCombo As Gizmox.WebGUI.Forms.ComboBox, myDataView As DataView, displayField As String, valueField As String)
        '
        ' Sanity Checks
        '
        If myCombo Is Nothing Then
            Throw New ArgumentNullException("myCombo", "No ComboBox assigned.")
        End If
        If myDataView Is Nothing Then
            Throw New ArgumentNullException("myDataView", "No Data to fill the ComboBox.")
        End If
        If String.IsNullOrEmpty(displayField) Then
            Throw New ArgumentNullException("displayField", "No field to list in the ComboBox.")
        End If
        myCombo.DisplayMember = displayField
        If String.IsNullOrEmpty(valueField) = False Then
            myCombo.ValueMember = valueField
        End If
        myCombo.DataSource = myDataView
    End Sub

    'Generic Function Overload 
    Public Shared Sub FillCombo(Of T)(myCombo As Gizmox.WebGUI.Forms.ComboBox, myCollection As IEnumerable(Of T), displayField As String, valueField As String)
        '
        ' Sanity Checks
        '
        If myCombo Is Nothing Then
            Throw New ArgumentNullException("myCombo", "No ComboBox assigned.")
        End If
        If myCollection Is Nothing Then
            Throw New ArgumentNullException("myCollection", "No Data to fill the ComboBox.")
        End If
        If String.IsNullOrEmpty(displayField) Then
            Throw New ArgumentNullException("displayField", "No field to list in the ComboBox.")
        End If
        ' The generic collection is bound as is; displayField and valueField must name members of
        ' T for the binding to show anything.
        myCombo.DisplayMember = displayField
        If String.IsNullOrEmpty(valueField) = False Then
            myCombo.ValueMember = valueField
        End If
        myCombo.DataSource = myCollection
    End Sub

    ''' <summary>
    ''' Takes the column ByRef, although the method only sets properties on it. The data is typed
    ''' Object, so any bindable source is accepted.
    ''' </summary>
    Public Shared Sub FillCombo(ByRef myCombo As Gizmox.WebGUI.Forms.DataGridViewComboBoxColumn, myCollection As Object, displayField As String, valueField As String)
        '
        ' Sanity Checks
        '
        If myCombo Is Nothing Then
            Throw New ArgumentNullException("myCombo", "No ComboBox assigned.")
        End If
        If myCollection Is Nothing Then
            Throw New ArgumentNullException("myCollection", "No Data to fill the ComboBox.")
        End If
        If String.IsNullOrEmpty(displayField) Then
            Throw New ArgumentNullException("displayField", "No field to list in the ComboBox.")
        End If
        myCombo.DisplayMember = displayField
        If String.IsNullOrEmpty(valueField) = False Then
            myCombo.ValueMember = valueField
        End If
        myCombo.DataSource = myCollection
    End Sub

    ''' <summary>
    ''' Per-cell version of the column overload, letting a single row use a list that differs from
    ''' the column's.
    ''' </summary>
    Public Shared Sub FillCombo(ByVal myCombo As Gizmox.WebGUI.Forms.DataGridViewComboBoxCell, myCollection As Object, displayField As String, valueField As String)
        '
        ' Sanity Checks
        '
        If myCombo Is Nothing Then
            Throw New ArgumentNullException("myCombo", "No ComboBox assigned.")
        End If
        If myCollection Is Nothing Then
            Throw New ArgumentNullException("myCollection", "No Data to fill the ComboBox.")
        End If
        If String.IsNullOrEmpty(displayField) Then
            Throw New ArgumentNullException("displayField", "No field to list in the ComboBox.")
        End If
        myCombo.DisplayMember = displayField
        If String.IsNullOrEmpty(valueField) = False Then
            myCombo.ValueMember = valueField
        End If
        myCombo.DataSource = myCollection
    End Sub

#End Region

End Class

''' <summary>
''' Plain holder that pairs a byte array field with a name. It has no logic, and both fields are
''' public and may be left unset.
''' </summary>
Public Class ImpressaoMunicipiosHelper
    Public Excel() As Byte
    Public Nome As String
End Class
