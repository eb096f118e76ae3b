Imports System.Data.Common

Namespace InovarMais.Core.Shared

    ''' <summary>
    ''' Picks a postal code from the program's list (table codigopostal of the main database):
    ''' the user searches by the four digits, the three digits and the place name, and picks a row;
    ''' when allowed, a code not in the list can be added. The chosen code comes back through
    ''' EscolheuCodigoPostal(id, cp4, cp3, localidade).
    ''' </summary>
    Public Class JLocalidades
        Inherits Gizmox.WebGUI.Forms.Form

        ''' <summary>
        ''' Raised at most once per pick: Escolher passes the selected row's Id, CP4, CP3 and
        ''' Localidade, and Criar passes the key of the newly inserted row with the typed values.
        ''' The form closes right after raising it.
        ''' </summary>
        Public Event EscolheuCodigoPostal(ByVal id As Integer, ByVal cp4 As Integer, ByVal cp3 As String, ByVal localidade As String)

        Private ReadOnly _CP4 As New Gizmox.WebGUI.Forms.TextBox()
        Private ReadOnly _CP3 As New Gizmox.WebGUI.Forms.TextBox()
        Private ReadOnly _Localidade As New Gizmox.WebGUI.Forms.TextBox()
        Private ReadOnly _Procurar As New Gizmox.WebGUI.Forms.Button()
        Private ReadOnly _Escolher As New Gizmox.WebGUI.Forms.Button()
        Private ReadOnly _Criar As New Gizmox.WebGUI.Forms.Button()
        Private ReadOnly _Lista As New Gizmox.WebGUI.Forms.DataGridView()
        Private ReadOnly _Mensagem As New Gizmox.WebGUI.Forms.Label()

        Public Sub New()
            Text = "Códigos postais"
            Width = 560
            Height = 420
            StartPosition = System.Windows.Forms.FormStartPosition.CenterParent

            Dim barra As New Gizmox.WebGUI.Forms.Panel()
            barra.Dock = System.Windows.Forms.DockStyle.Top
            barra.Height = 34
            _CP4.SetBounds(8, 6, 50, 22)
            _CP3.SetBounds(64, 6, 40, 22)
            _Localidade.SetBounds(110, 6, 240, 22)
            _Procurar.Text = "Procurar"
            _Procurar.SetBounds(356, 5, 80, 24)
            _Criar.Text = "Criar"
            _Criar.SetBounds(442, 5, 80, 24)
            ' The Criar button stays hidden until PopulateForm(True) is called.
            _Criar.Visible = False
            barra.Controls.Add(_CP4)
            barra.Controls.Add(_CP3)
            barra.Controls.Add(_Localidade)
            barra.Controls.Add(_Procurar)
            barra.Controls.Add(_Criar)

            _Lista.Dock = System.Windows.Forms.DockStyle.Fill
            _Lista.ReadOnly = True
            _Lista.AllowUserToAddRows = False
            _Lista.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
            _Lista.MultiSelect = False

            _Mensagem.Dock = System.Windows.Forms.DockStyle.Bottom
            _Mensagem.Height = 20
            _Escolher.Text = "Escolher"
            _Escolher.Dock = System.Windows.Forms.DockStyle.Bottom

            Controls.Add(_Lista)
            Controls.Add(barra)
            Controls.Add(_Mensagem)
            Controls.Add(_Escolher)

            AddHandler _Procurar.Click, Sub(s, e) Procurar()
            AddHandler _Escolher.Click, Sub(s, e) Escolher()
            ' RowIndex is -1 on the header row, so a double-click there does not pick anything.
            AddHandler _Lista.CellDoubleClick, Sub(s, e) If e.RowIndex >= 0 Then Escolher()
            AddHandler _Criar.Click, Sub(s, e) Criar()
        End Sub

        Public Property ValorCP4 As String
            Get
                Return _CP4.Text
            End Get
            Set(value As String)
                ' Nothing is stored as an empty text, so the Trim calls in Procurar and Criar can
                ' rely on a non-null value.
                _CP4.Text = If(value, "")
            End Set
        End Property

        Public Property ValorCP3 As String
            Get
                Return _CP3.Text
            End Get
            Set(value As String)
                _CP3.Text = If(value, "")
            End Set
        End Property

        Public Property ValorLocalidade As String
            Get
                Return _Localidade.Text
            End Get
            Set(value As String)
                _Localidade.Text = If(value, "")
            End Set
        End Property

        ''' <summary>Lists the codes matching the values given; podeCriarCodPostal lets the user add a missing one.</summary>
        Public Sub PopulateForm(ByVal podeCriarCodPostal As Boolean)
            _Criar.Visible = podeCriarCodPostal
            ' The first search uses whatever ValorCP4, ValorCP3 and ValorLocalidade hold, so
            ' callers set those properties before calling this.
            Procurar()
        End Sub

        Private Sub Procurar()
            ' A field left empty after Trim switches its filter off through the "@x = ''" test in
            ' the query. The digit fields match as a prefix of the number's text, so "47" finds
            ' 4700 to 4799. The place name matches anywhere in the name, without regard to case.
            ' At most 500 rows come back.
            Dim cp4 = ValorCP4.Trim(), cp3 = ValorCP3.Trim(), loc = ValorLocalidade.Trim()
            Dim dt = SQL.Q(BdItem.Inovar,
                "SELECT pk_codigopostal AS ""Id"", cp4 AS ""CP4"", cp3 AS ""CP3"", localidade AS ""Localidade"" FROM codigopostal " &
                "WHERE (@cp4 = '' OR CAST(cp4 AS varchar) LIKE @cp4 || '%') AND (@cp3 = '' OR CAST(cp3 AS varchar) LIKE @cp3 || '%') " &
                "AND (@loc = '' OR upper(localidade) LIKE '%' || upper(@loc) || '%') ORDER BY cp4, cp3, localidade LIMIT 500",
                SQL.Parameter("cp4", cp4), SQL.Parameter("cp3", cp3), SQL.Parameter("loc", loc))
            _Lista.DataSource = dt
            ' The Id column stays in the bound table so Escolher can read it, but it is not shown
            ' to the user.
            If _Lista.Columns.Contains("Id") Then _Lista.Columns("Id").Visible = False
            _Mensagem.Text = If(dt.Rows.Count = 0, "Não foram encontrados códigos postais.", dt.Rows.Count & " código(s) postal(ais).")
        End Sub

        Private Sub Escolher()
            ' CurrentRow is Nothing when the search found no rows.
            If _Lista.CurrentRow Is Nothing Then
                _Mensagem.Text = "Escolha um código postal da lista."
                Return
            End If
            ' Because the grid is bound to a DataTable, each row's bound item is a DataRowView.
            ' The column names read here are the quoted aliases from Procurar's query.
            Dim row = DirectCast(_Lista.CurrentRow.DataBoundItem, DataRowView).Row
            RaiseEvent EscolheuCodigoPostal(CInt(row("Id")), CInt(row("CP4")), Convert.ToString(row("CP3")), Convert.ToString(row("Localidade")))
            Close()
        End Sub

        Private Sub Criar()
            Dim cp4 = ValorCP4.Trim(), cp3 = ValorCP3.Trim(), loc = ValorLocalidade.Trim()
            ' Both codes must be exactly four and three digits, and the place name must not be
            ' empty. For example, "4700" and "012" pass, while "470" or "47a0" fail and leave only
            ' the message.
            If Not System.Text.RegularExpressions.Regex.IsMatch(cp4, "^\d{4}$") OrElse Not System.Text.RegularExpressions.Regex.IsMatch(cp3, "^\d{3}$") OrElse loc = "" Then
                _Mensagem.Text = "Indique 4 algarismos, 3 algarismos e a localidade."
                Return
            End If
            ' SQL.Q is used instead of SQL.X because RETURNING gives the new key back as a
            ' one-row, one-column table.
            Dim dt = SQL.Q(BdItem.Inovar,
                "INSERT INTO codigopostal (cp4, cp3, localidade) VALUES (@cp4, @cp3, @loc) RETURNING pk_codigopostal",
                SQL.Parameter("cp4", cp4), SQL.Parameter("cp3", cp3), SQL.Parameter("loc", loc))
            ' CInt(cp4) cannot fail here, because the regex above has already required exactly
            ' four digits.
            RaiseEvent EscolheuCodigoPostal(CInt(dt.Rows(0)(0)), CInt(cp4), cp3, loc)
            Close()
        End Sub

    End Class

End Namespace
