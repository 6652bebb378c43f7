' Builds the cells of one GridView template column at runtime. The constructor fixes which row
' type and which data field an instance serves. InstantiateIn then adds a header caption, a
' read-only literal for a key column, or an editable score textbox with a numeric spinner and two
' validators. The literal and the textbox get their text later, when the grid data-binds, through
' handlers that read the field named by pDataItem from the row's DataRowView.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports AjaxControlToolkit
Public Class Add_GridViewTemplate
    Implements ITemplate
    ''' <summary>
    ''' Only Header and DataRow produce controls; for any other row type InstantiateIn leaves the
    ''' container empty.
    ''' </summary>
    Private rowType As DataControlRowType
    Dim column_title As String
    ''' <summary>
    ''' Name of the bound data field. It also forms the textbox ID that the extender and validators
    ''' target.
    ''' </summary>
    Dim pDataItem As String
    Dim pIsKeyCloumn As Boolean
    Dim pMaxScore As Decimal

    Public Sub New(ByVal isKeyCloumn As Boolean, ByVal r_type As DataControlRowType, ByVal col_name As String, _
    ByVal dataItem As String, ByVal maxScore As Decimal)
        rowType = r_type
        column_title = col_name
        pDataItem = dataItem
        pIsKeyCloumn = isKeyCloumn
        pMaxScore = maxScore
        ' A negative maximum is raised to 0, so the spinner and range validator then accept only
        ' 0.
        If pMaxScore < 0 Then
            pMaxScore = 0
        End If
    End Sub

    Public Sub InstantiateIn(ByVal container As Control) Implements ITemplate.InstantiateIn
        Select Case rowType
            Case DataControlRowType.Header
                Dim l As New Literal
                l.Text = column_title
                container.Controls.Add(l)
            Case DataControlRowType.DataRow
                If pIsKeyCloumn Then
                    Dim l As New Literal
                    container.Controls.Add(l)
                    AddHandler l.DataBinding, AddressOf keyOnDataBinding
                Else
                    Dim cid As String
                    Dim textbox As New TextBox
                    container.Controls.Add(textbox)
                    ' For field "7" the ID is "TB_7". The GridViewRow is the naming container, so
                    ' the same ID can repeat in every row while the extender and validators still
                    ' resolve it inside their own row.
                    cid = String.Format("TB_{0}", pDataItem)
                    textbox.ID = cid
                    textbox.Width = 50
                    AddHandler textbox.DataBinding, AddressOf scoreOnDataBinding

                    Dim eubx As New NumericUpDownExtender
                    container.Controls.Add(eubx)
                    eubx.TargetControlID = cid
                    eubx.Width = 50
                    eubx.Maximum = pMaxScore
                    eubx.Minimum = 0

                    ' The required-field check rejects an empty box. The range check compares as
                    ' Double between 0 and pMaxScore, so with a maximum of 10 both 10.5 and -1
                    ' fail.
                    Dim rfvx As New RequiredFieldValidator
                    container.Controls.Add(rfvx)
                    rfvx.ControlToValidate = cid
                    rfvx.ErrorMessage = "*"
                    rfvx.Display = ValidatorDisplay.Dynamic

                    Dim revx As New RangeValidator
                    container.Controls.Add(revx)
                    revx.ControlToValidate = cid
                    revx.Type = ValidationDataType.Double
                    revx.Display = ValidatorDisplay.Dynamic
                    revx.ErrorMessage = "*"
                    revx.MaximumValue = CStr(pMaxScore)
                    revx.MinimumValue = "0"
                End If
        End Select
        Return
    End Sub
    Sub keyOnDataBinding(ByVal sender As Object, ByVal e As EventArgs)
        Dim l As Literal = CType(sender, Literal)
        ' A control in a template cell has the GridViewRow as its naming container. DataItem is
        ' only filled during data binding, and the cast assumes the grid is bound to a DataTable
        ' or DataView.
        Dim row As GridViewRow = CType(l.NamingContainer, GridViewRow)

        l.Text = CType(row.DataItem, System.Data.DataRowView).Item(pDataItem).ToString()
        Return
    End Sub

    Sub scoreOnDataBinding(ByVal sender As Object, ByVal e As EventArgs)
        Dim l As TextBox = CType(sender, TextBox)
        Dim row As GridViewRow = CType(l.NamingContainer, GridViewRow)

        ' Uses the same field lookup as the key handler, so the current stored score pre-fills the
        ' editable box.
        l.Text = CType(row.DataItem, System.Data.DataRowView).Item(pDataItem).ToString()
        Return
    End Sub
End Class
