' Styles Gizmox data grids through BaseStyle. ApplyDefaultStyles builds the default look (no user
' adding, deleting or resizing, pt-PT formatting, a bold centred header) and finishes with
' NoAlternatingRows, which overwrites some settings made earlier in it. The private presets adjust
' that base: BlackTextHeader, TextoHeaderPequeno and HeaderAlignLeft replace the whole header
' style, while CollapsibleHeaders edits the current one in place. The shared helpers style one
' cell of the grid's last row, so they affect whichever row is last when called.
Imports InovarMais.Core.Web
Imports InovarMais.Core.Web.Style
Imports Gizmox.WebGUI.Forms
Imports System.Drawing

<Serializable()> _
Public Class DataGridViewStyler
    Inherits BaseStyle(Of DataGridView)
    Implements IStyle

    Protected Overrides Sub ApplyDefaultStyles(c As DataGridView)
        If (c.CustomTemplate <> "NoStyler") Then
            ' Row and header cells share this pt-PT culture as their FormatProvider, so formatted
            ' numbers and dates follow Portuguese conventions, e.g. a comma as the decimal
            ' separator.
            Dim culturePortugal As System.Globalization.CultureInfo
            culturePortugal = New System.Globalization.CultureInfo("pt-PT")

            Dim defaultCellStyle As DataGridViewCellStyle = New DataGridViewCellStyle()
            defaultCellStyle.Font = New Font("Tahoma", 8.25!, FontStyle.Regular, GraphicsUnit.Point, 0)
            defaultCellStyle.FormatProvider = culturePortugal
            defaultCellStyle.NullValue = ""

            c.AllowUserToAddRows = False
            c.AllowUserToDeleteRows = False
            c.AllowUserToResizeColumns = False
            c.AllowUserToResizeRows = False
            c.BackgroundColor = System.Drawing.Color.White

            ' NoAlternatingRows at the end sets this to Single, so the final cell border style is
            ' Single.
            c.CellBorderStyle = DataGridViewCellBorderStyle.None
            c.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.EnableResizing
            ' Starting height of 26; the header presets raise it to 35, 40, 45 or 50.
            c.ColumnHeadersHeight = 26
            c.RowHeadersVisible = False
            c.RowHeadersWidth = 50
            c.RowsDefaultCellStyle = defaultCellStyle
            c.ScrollBars = System.Windows.Forms.ScrollBars.Vertical

            'ESTILO COLUNA DO CABECALHO
            Dim colStyle As DataGridViewCellStyle = New DataGridViewCellStyle()
            colStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            colStyle.BackColor = System.Drawing.SystemColors.Control
            colStyle.FormatProvider = culturePortugal
            colStyle.WrapMode = DataGridViewTriState.True
            colStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            'Devido à utilização fontes coloridas, foi necessário clarificar que a cor da letra, no header, deve ser a mesma utilizada no resto do InovarMais
            colStyle.Font = New Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            colStyle.ForeColor = System.Drawing.Color.Black


            c.BorderColor = Color.Silver
            c.BorderStyle = BorderStyle.FixedSingle
            ' Presets that later replace this object drop the pt-PT FormatProvider set on it.
            c.ColumnHeadersDefaultCellStyle = colStyle

            NoAlternatingRows(c)
        End If

    End Sub

    Public Overloads Sub Apply(c As Control) Implements IStyle.Apply
        MyBase.Apply(c)
    End Sub

    Public Overloads Sub ForceApply(c As Control) Implements IStyle.ForceApply
        MyBase.ForceApply(c)
    End Sub

    Private Sub CollapsibleHeaders(c As DataGridView)
        ' Edits the existing header style rather than replacing it, so font, alignment and
        ' formatting from earlier presets survive and only the colours change.
        c.ColumnHeadersDefaultCellStyle.BackColor = Color.FromArgb(232, 239, 243)
        c.ColumnHeadersDefaultCellStyle.ForeColor = Color.FromArgb(64, 64, 64)
    End Sub

    Private Sub BothScroolBars(c As DataGridView)
        c.ScrollBars = System.Windows.Forms.ScrollBars.Both
    End Sub

    Private Sub FullRowSelect(c As DataGridView)
        c.SelectionMode = Gizmox.WebGUI.Forms.DataGridViewSelectionMode.FullRowSelect
    End Sub

    Private Sub AllowUserToInsertAndDelete(c As DataGridView)
        c.AllowUserToAddRows = True
        c.AllowUserToDeleteRows = True
    End Sub

    Private Sub NoAlternatingRows(c As DataGridView)
        c.RowHeadersVisible = False
        c.AlternatingRowsDefaultCellStyle = New DataGridViewCellStyle()
        c.GridColor = Color.Silver
        c.BorderWidth = 1
        ' Single borders with a Silver grid colour give visible cell lines; NoGridLines keeps the
        ' borders but makes them transparent.
        c.CellBorderStyle = DataGridViewCellBorderStyle.Single
    End Sub

    Private Sub BorderPopUp(c As DataGridView)
        c.BorderColor = Color.LightSteelBlue
        c.BorderWidth = 1
        ' Uses the same LightSteelBlue as the background of FormStyler's pop-up forms.
        c.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
    End Sub

    Private Sub BlackTextHeader(c As DataGridView)
        Dim CellStyle As New DataGridViewCellStyle
        CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        CellStyle.BackColor = SystemColors.Control
        CellStyle.Font = New Font("Trebuchet MS", 8.25!, FontStyle.Bold, GraphicsUnit.Point, 0)
        CellStyle.ForeColor = Color.Black
        CellStyle.SelectionBackColor = SystemColors.Highlight
        CellStyle.SelectionForeColor = SystemColors.HighlightText
        CellStyle.WrapMode = DataGridViewTriState.True
        ' Replaces the whole header style, so earlier header colours and the pt-PT FormatProvider
        ' are lost; selection colours use the system highlight colours.
        c.ColumnHeadersDefaultCellStyle = CellStyle
    End Sub

    Private Sub AutoWrap(c As DataGridView)
        c.DefaultCellStyle.WrapMode = DataGridViewTriState.True
        c.RowsDefaultCellStyle.WrapMode = DataGridViewTriState.True
        ' Rows grow in height to fit wrapped cell text; row header cells are not measured.
        c.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
    End Sub

    Private Sub SemBorder(c As DataGridView)
        c.BorderStyle = BorderStyle.None
    End Sub

    Private Sub TextoHeaderPequeno(c As DataGridView)
        Dim CellStyle As New DataGridViewCellStyle
        CellStyle.BackColor = SystemColors.Control
        CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        CellStyle.ForeColor = Color.Black
        ' 7.25 points, one point smaller than the 8.25 used by the other header styles.
        CellStyle.Font = New Font("Trebuchet MS", 7.25!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        c.ColumnHeadersDefaultCellStyle = CellStyle
    End Sub

    Public Shared Sub TextoCorVerde(ByVal dg As DataGridView, ByVal col As DataGridViewTextBoxColumn)
        ' Looks up the cell by col.Name in the current last row, so that name must match a column
        ' of dg; only that one cell turns green.
        dg.LastRow.Cells(col.Name).Style.ForeColor = Color.Green
    End Sub

    Public Shared Sub TextoCorVerdeEbold(ByVal dg As DataGridView, ByVal col As DataGridViewTextBoxColumn)
        Dim DefaultCellStyle As New DataGridViewCellStyle

        dg.LastRow.Cells(col.Name).Style.ForeColor = Color.Green
        dg.LastRow.Cells(col.Name).Style.Font = New Font("Tahoma", 8.25!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
    End Sub

    Public Shared Function GetDefaultFontBold() As Font
        ' Builds a new Font on each call, the same Tahoma bold that TextoBold and
        ' TextoCorVerdeEbold apply, so each caller gets its own instance.
        Return New Font("Tahoma", 8.25!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
    End Function

    Public Shared Sub TextoBold(ByVal dg As DataGridView, ByVal col As DataGridViewTextBoxColumn)
        Dim DefaultCellStyle As New DataGridViewCellStyle
        dg.LastRow.Cells(col.Name).Style.Font = New Font("Tahoma", 8.25!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
    End Sub

    Private Sub Header40(c As DataGridView)
        c.ColumnHeadersHeight = 40
    End Sub

    Private Sub Header35(c As DataGridView)
        c.ColumnHeadersHeight = 35
    End Sub

    Private Sub Header50(c As DataGridView)
        c.ColumnHeadersHeight = 50
    End Sub

    Private Sub NoHeader(c As DataGridView)
        c.ColumnHeadersVisible = False
    End Sub

    Private Sub HeaderMaior(c As DataGridView)
        c.ColumnHeadersHeight = 45
    End Sub

    Private Sub HeaderMMaior(c As DataGridView)
        ' Gives 35, the same height as Header35.
        c.ColumnHeadersHeight = 35
    End Sub

    Private Sub HeaderAlignLeft(c As DataGridView)
        Dim CellStyle As New DataGridViewCellStyle
        CellStyle.BackColor = SystemColors.Control
        CellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        CellStyle.ForeColor = Color.Black
        CellStyle.Font = New Font("Trebuchet MS", 8.25!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        c.ColumnHeadersDefaultCellStyle = CellStyle
    End Sub

    Private Sub ColunasReadOnlyCinza(c As DataGridView)
        ' Tints only the columns that exist and are already read-only at call time; columns added
        ' or made read-only later keep their colours.
        For Each col As DataGridViewColumn In c.Columns
            If col.ReadOnly Then
                col.DefaultCellStyle.BackColor = Color.LightGray
                col.DefaultCellStyle.SelectionBackColor = Color.DimGray
            End If
        Next
    End Sub

    Private Sub NoSelectionColor(c As DataGridView)
        ' Edits the rows' style in place, so its other settings, such as the pt-PT FormatProvider,
        ' stay.
        c.RowsDefaultCellStyle.SelectionBackColor = Color.Transparent
    End Sub

    Private Sub NoGridLines(c As DataGridView)
        ' Keeps single one-pixel cell borders but draws them transparent, so the cell layout
        ' matches NoAlternatingRows without visible lines.
        c.GridColor = Color.Transparent
        c.BorderWidth = 1
        c.CellBorderStyle = DataGridViewCellBorderStyle.Single
    End Sub

End Class
