' Builds DataGridView columns in named groups, with a header control for each group shown above
' its columns. Callers describe columns as Coluna settings, collect them in GroupColunas objects
' that each also hold a header control, and pass the list of groups to AddGroupedColumns. That
' method first works out the width of fill columns from the grid width left after fixed columns
' and scroll space. It then creates one grid column per Coluna through GetColumnByType. Finally it
' docks each group's header control in the headers panel, sized to the summed width of the group's
' columns.
Imports EnsinoBasico.SemestresDGHelper
Imports System.Drawing
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common.Resources

Public Class SemestresDGHelper
    ''' <summary>
    ''' Chooses the grid column class made for a Coluna. Text is the default of Coluna.Tipo and also
    ''' the fallback in GetColumnByType.
    ''' </summary>
    Public Enum ColumnType
        Text
        ComboBox
        CheckBox
        Image
    End Enum

    ''' <summary>
    ''' Agrupamento de colunas com funções para facilitar o preenchimento dos dados nas colunas. Pode ser utilizado como simples container.
    ''' </summary>
    Public Class GroupColunas
        ''' <summary>
        ''' Header control placed above this group's columns. AddGroupedColumns sets its width and
        ''' dock and adds it to the headers panel only when both it and the headers panel are not
        ''' Nothing.
        ''' </summary>
        Public Property GroupControl As Control
        ''' <summary>
        ''' Every constructor assigns this list again. The overload that takes a list keeps the
        ''' caller's own list, so later AddColumn calls add to that list.
        ''' </summary>
        Public Property Colunas As List(Of Coluna) = New List(Of Coluna)()

        ''' <summary>
        ''' Injeta uma margin nos lados do header do grupo para alinhar com as colunas DataGridView.
        ''' </summary>
        ''' <param name="HeaderText">The header text.</param>
        Public Sub New(ByVal HeaderText As String, applyStyle As Boolean, ByVal sidePadding As Integer)
            ' The panel's side padding narrows the header docked at its top. With sidePadding 3
            ' and a group 100 pixels wide, the label spans the middle 94 pixels.
            Dim panel As New Panel()
            panel.DockPadding.Left = sidePadding
            panel.DockPadding.Right = sidePadding

            Dim header As Control = BuildHeaderControl(HeaderText, applyStyle)
            header.Dock = DockStyle.Top
            panel.Controls.Add(header)
            Me.GroupControl = panel

            Colunas = New List(Of Coluna)
        End Sub

        ''' <summary>
        ''' Cria grupo sem margin no header
        ''' </summary>
        ''' <param name="HeaderText">The header text.</param>
        Public Sub New(ByVal HeaderText As String, applyStyle As Boolean)
            ' Without a wrapping panel the label itself is the group control and takes the full
            ' group width.
            Dim header As Control = BuildHeaderControl(HeaderText, applyStyle)
            Me.GroupControl = header

            Colunas = New List(Of Coluna)
        End Sub

        Public Sub New(ByVal group As Control)
            Me.GroupControl = group
            Me.Colunas = New List(Of Coluna)
        End Sub

        Public Sub New(ByVal group As Control, ByVal colunas As List(Of Coluna))
            Me.GroupControl = group
            Me.Colunas = colunas
        End Sub

        Public Sub AddColumn(ByVal name As String, ByVal text As String, ByVal width As Integer, ByVal tag As Object)
            Colunas.Add(New Coluna(name, text, width, tag))
        End Sub

        Public Sub AddColumn(ByVal name As String, ByVal text As String, ByVal width As Integer, ByVal tooltip As String, ByVal tag As Object)
            Colunas.Add(New Coluna(name, text, width, tooltip, tag))
        End Sub

        Public Sub AddColumn(ByVal name As String, ByVal text As String, ByVal width As Integer, ByVal tooltip As String, ByVal [fill] As Boolean, ByVal alignment As DataGridViewContentAlignment, ByVal tag As Object)
            Colunas.Add(New Coluna(name, text, width, tooltip, tag) With {
                .Fill = [fill],
                .Alignment = alignment
            })
        End Sub

        ''' <summary>
        ''' Falls through to the next overloads with an empty tooltip and a read-only column.
        ''' </summary>
        Public Sub AddColumnWithTipo(ByVal tipo As ColumnType, ByVal name As String, ByVal text As String, ByVal width As Integer, ByVal tag As Object)
            AddColumnWithTipo(tipo, name, text, width, tag, "")
        End Sub

        Public Sub AddColumnWithTipo(ByVal tipo As ColumnType, ByVal name As String, ByVal text As String, ByVal width As Integer, ByVal tag As Object, ByVal tooltip As String)
            AddColumnWithTipo(tipo, name, text, width, tag, tooltip, True)
        End Sub

        Public Sub AddColumnWithTipo(ByVal tipo As ColumnType, ByVal name As String, ByVal text As String, ByVal width As Integer, ByVal tag As Object, ByVal tooltip As String, ByVal isReadOnly As Boolean)
            ' Only the AddColumnWithTipo path sets Tipo; the AddColumn overloads leave it at Text.
            Colunas.Add(New Coluna(name, text, width, tooltip, tag) With {
                .Tipo = tipo,
                .IsReadonly = isReadOnly
            })
        End Sub

        Public Shared Function SingleColumnGroup(ByVal groupControl As Control, ByVal name As String, ByVal text As String, ByVal width As Integer) As GroupColunas
            Return New GroupColunas(groupControl, New List(Of Coluna) From {
                New Coluna(name, text, width, Nothing)
            })
        End Function

        Public Shared Function SingleColumnGroup(ByVal groupControl As Control, ByVal name As String, ByVal text As String, ByVal width As Integer, ByVal tag As Object) As GroupColunas
            Return New GroupColunas(groupControl, New List(Of Coluna) From {
                New Coluna(name, text, width, tag)
            })
        End Function

        Public Shared Function SingleColumnGroup(ByVal groupControl As Control, ByVal name As String, ByVal text As String, ByVal width As Integer, ByVal tooltip As String, ByVal tag As Object) As GroupColunas
            Return New GroupColunas(groupControl, New List(Of Coluna) From {
                New Coluna(name, text, width, tooltip, tag)
            })
        End Function
        Public Shared Function SingleColumnGroup(ByVal groupControl As Control, ByVal name As String, ByVal text As String, ByVal width As Integer, ByVal tag As Object, ByVal fill As Boolean, ByVal align As DataGridViewContentAlignment) As GroupColunas
            Return New GroupColunas(groupControl, New List(Of Coluna) From {
                New Coluna(name, text, width, tag) With {
                    .Fill = fill,
                    .Alignment = align
                }
            })
        End Function

        ''' <summary>
        ''' Cria um grupo com apenas uma coluna.
        ''' </summary>
        ''' <param name="colName">Nome da unica coluna</param>
        ''' <param name="width">Largura da coluna. O Grupo vai ter o mesmo tamanho que a coluna.</param>
        ''' <remarks>O header text do grupo e da coluna ficam ambos vazios.</remarks>
        Public Shared Function SingleColumnGroup(ByVal colName As String, ByVal width As Integer, ByVal tag As Object) As GroupColunas
            ' A single space as header text keeps the label blank, and applyStyle False leaves it
            ' unstyled.
            Dim grp As New GroupColunas(" ", False)
            grp.AddColumn(colName, " ", width, tag)
            Return grp
        End Function

        Public Shared Function SingleColumnGroup(ByVal grpControl As Control, ByVal col As Coluna) As GroupColunas
            Return New GroupColunas(grpControl, {col}.ToList)
        End Function

        Public Shared Function SingleColumnGroup(ByVal col As Coluna) As GroupColunas
            Dim grp As New GroupColunas(" ", False)
            grp.Colunas.Add(col)
            Return grp
        End Function

        ''' <summary>
        ''' A separator is a blank one-column group with no tag, so its width acts as a fixed gap
        ''' between groups.
        ''' </summary>
        Public Shared Function Separador(ByVal colName As String, ByVal width As Integer) As GroupColunas
            Return SingleColumnGroup(colName, width, Nothing)
        End Function

        Public Shared Function BuildHeaderControl(ByVal headerText As String, applyStyle As Boolean) As Control
            Dim hdrControl As New Label(headerText)
            ' AutoSize is off so the label keeps the width assigned later in AddGroupedColumns,
            ' the sum of the group's column widths.
            hdrControl.AutoSize = False
            ' Without applyStyle the label keeps the framework's default look.
            If applyStyle Then
                hdrControl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                hdrControl.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                hdrControl.ForeColor = Color.Black
                hdrControl.BackColor = System.Drawing.ColorTranslator.FromHtml("#F1F1F1")
                hdrControl.BorderColor = Color.White
                hdrControl.BorderStyle = BorderStyle.None
            End If
            Return hdrControl
        End Function
    End Class


    ''' <summary>
    ''' Plain settings for one grid column. AddGroupedColumns copies them into a new
    ''' DataGridViewColumn, so changing a Coluna after that call does not change the grid.
    ''' </summary>
    Public Class Coluna
        Public Sub New(ByVal name As String, ByVal text As String, ByVal width As Integer, ByVal tag As Object)
            Me.Name = name
            Me.Text = text
            Me.Width = width
            Me.Tag = tag
        End Sub

        Public Sub New(ByVal name As String, ByVal text As String, ByVal width As Integer, ByVal tooltip As String, ByVal tag As Object)
            Me.Name = name
            Me.Text = text
            Me.Width = width
            Me.Tooltip = tooltip
            Me.Tag = tag
        End Sub

        Public Sub New(ByVal name As String, ByVal text As String, ByVal width As Integer, ByVal alignment As DataGridViewContentAlignment, ByVal tag As Object)
            Me.Name = name
            Me.Text = text
            Me.Width = width
            Me.Alignment = alignment
            Me.Tag = tag
        End Sub

        Public Sub New(ByVal name As String, ByVal text As String, ByVal width As Integer, ByVal isReadOnly As Boolean, ByVal alignment As DataGridViewContentAlignment, ByVal tag As Object)
            Me.Name = name
            Me.Text = text
            Me.Width = width
            Me.IsReadonly = isReadOnly
            Me.Alignment = alignment
            Me.Tag = tag
        End Sub

        Public Property Name As String
        Public Property Text As String
        Public Property Width As Integer
        Public Property Fill As Boolean = False
        ''' <summary>
        ''' Nothing leaves the grid's default cell colour in place; only a set value is copied to
        ''' DefaultCellStyle.
        ''' </summary>
        Public Property BackColor As Color?
        Public Property ForeColor As Color?
        ''' <summary>
        ''' Columns are read-only unless a constructor or the caller sets this to False.
        ''' </summary>
        Public Property IsReadonly As Boolean = True
        Public Property CellTextBold As Boolean = False
        Public Property Alignment As DataGridViewContentAlignment = DataGridViewContentAlignment.MiddleCenter
        Public Property Tipo As SemestresDGHelper.ColumnType = SemestresDGHelper.ColumnType.Text
        Public Property Tooltip As String
        Public Property Tag As Object
    End Class

    Public Sub AddGroupedColumns(
        ByVal dg As DataGridView,
        ByVal headersControl As Panel,
        ByVal grupos As List(Of GroupColunas),
        Optional ByVal reserveSpaceForScroll As Boolean = True,
        Optional ByVal scrollSpaceWidth As Integer = 23)

        ' By default 23 pixels are kept free for the vertical scroll bar; with
        ' reserveSpaceForScroll False nothing is reserved.
        Dim scrollSpace As Integer = If(reserveSpaceForScroll, scrollSpaceWidth, 0)

        Dim tableWidth As Integer = dg.Width
        Dim sumWidth As Integer = 0
        Dim fixedWidth As Integer = 0

        Dim colunasAFillar As New List(Of DataGridViewColumn)

        Dim miscPixels As Integer
        Dim totalColsFill As Integer
        Dim totalCells As Integer
        Dim colFillWidth As Integer = 0

        ' Of the columns already in the grid, those in Fill mode share the free width with the new
        ' fill columns, and the others only reduce the width left.
        For Each c As DataGridViewColumn In dg.Columns
            If c.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill Then
                colunasAFillar.Add(c)
            Else
                sumWidth += c.Width
            End If
        Next

        totalColsFill = (From g In grupos From x In g.Colunas Where x.Fill).Count
        fixedWidth = tableWidth - sumWidth
        ' Free width for all fill columns is the grid width minus existing fixed columns, new
        ' non-fill columns and the scroll space.
        miscPixels = fixedWidth - (From g In grupos From x In g.Colunas Where Not x.Fill Select x.Width).Sum - scrollSpace
        totalCells = colunasAFillar.Count + totalColsFill

        ' calc new cols width
        If totalCells > 0 Then
            ' Example: a grid 800 wide, existing fixed columns of 100, and new non-fill columns of
            ' 200 and 150 with 23 scroll space gives miscPixels 327. With two fill columns 327 / 2
            ' = 163.5, and CInt rounds halves to even, so each gets 164. With no fill columns
            ' colFillWidth stays 0 and is never used.
            colFillWidth = CInt(miscPixels / totalCells)
        End If

        For Each dr As DataGridViewColumn In colunasAFillar
            ' Existing fill columns are switched to a fixed width so they stop resizing and keep
            ' the computed share.
            dr.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            dr.Width = colFillWidth
        Next

        If headersControl IsNot Nothing Then
            ' Moves the header row's right edge in by the scroll space minus 5 pixels, which is 18
            ' with the default of 23.
            Dim headerPadding As Integer = scrollSpace - 5
            ' Headers Panel
            If headersControl.Dock <> DockStyle.None Then
                headersControl.Padding = New Padding(0, 0, headerPadding, 0)                  ' pad added to control to fit colu
            Else
                headersControl.DockPadding.Right = headerPadding                              '    .DockStyle:None Empurra o Header para a esquerda impedindo que fique justificado à direita como deve ser.
            End If
        End If

        ' add cols
        For Each grp As GroupColunas In grupos
            Dim groupWidth As Integer = 0
            For Each col As Coluna In grp.Colunas

                ' A new column object is created for each Coluna, typed by its Tipo.
                Dim c As DataGridViewColumn = GetColumnByType(col.Tipo)

                c.HeaderText = col.Text
                c.Name = col.Name
                c.ReadOnly = col.IsReadonly
                c.DefaultCellStyle.Alignment = col.Alignment
                c.Tag = col.Tag
                c.ToolTipText = col.Tooltip

                If col.BackColor IsNot Nothing Then
                    c.DefaultCellStyle.BackColor = col.BackColor.Value
                End If

                If col.ForeColor IsNot Nothing Then
                    c.DefaultCellStyle.ForeColor = col.ForeColor.Value
                End If

                If col.CellTextBold Then
                    ' Bold cell text uses Tahoma, which is separate from the header label font.
                    c.DefaultCellStyle.Font = New Font("Tahoma", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
                End If

                If col.Fill Then
                    ' New fill columns get the same share as existing ones but keep a fixed width,
                    ' since their AutoSizeMode is not changed.
                    c.Width = colFillWidth
                Else
                    ' The minimum is lowered first, so a width smaller than the column's default
                    ' minimum is kept as given instead of being limited by it.
                    If c.MinimumWidth > col.Width Then
                        c.MinimumWidth = col.Width
                    End If
                    c.Width = col.Width
                End If

                ' The group header width is the sum of its columns' final widths, fill shares
                ' included.
                groupWidth += c.Width
                dg.Columns.Add(c)
            Next

            ' add grp
            If grp.GroupControl IsNot Nothing AndAlso headersControl IsNot Nothing Then
                grp.GroupControl.Width = groupWidth
                grp.GroupControl.Dock = DockStyle.Left
                headersControl.Controls.Add(grp.GroupControl)
            End If
        Next

        dg.Update()

    End Sub

    ''' <summary>
    ''' Maps ColumnType to a new column instance. Any value other than ComboBox, CheckBox or Image
    ''' gives a text box column.
    ''' </summary>
    Private Function GetColumnByType(ByVal tipo As ColumnType) As DataGridViewColumn
        Dim c As DataGridViewColumn
        If tipo = ColumnType.ComboBox Then
            c = New DataGridViewComboBoxColumn()

        ElseIf tipo = ColumnType.CheckBox Then
            c = New DataGridViewCheckBoxColumn()

        ElseIf tipo = ColumnType.Image Then
            c = New DataGridViewImageColumn()
        Else
            c = New DataGridViewTextBoxColumn()

        End If
        Return c
    End Function


End Class
