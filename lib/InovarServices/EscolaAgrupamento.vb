Imports Gizmox.WebGUI.Forms

Namespace InovarServices.GLOBAL_.Escola.Agrupamento.DTO

    Partial Public Class ConfiguracaoAnoLectivo
        ''' <summary>
        ''' Set to True before the query runs, so LeDados reads the database at most once per
        ''' instance. When no row matches, or the read throws, later calls still return the defaults
        ''' ("" and 0).
        ''' </summary>
        Private _dadosLidos As Boolean
        Private _morada As String = ""
        Private _idCodigoPostal As Integer
        Private _codigoMISI As Integer

        ''' <summary>Reads the school's address, postal code and MISI code (escolaagrupamento) once.</summary>
        Private Sub LeDados()
            If _dadosLidos Then Return
            _dadosLidos = True
            ' The coalesce calls turn null columns into "" and 0, so the three fields never hold
            ' Nothing from the database.
            Dim dt = Db.Q("SELECT coalesce(morada, '') AS morada, coalesce(fk_codigopostal, 0) AS fk_codigopostal, coalesce(codigomisi, 0) AS codigomisi " &
                          "FROM escolaagrupamento WHERE pk_escolaagrupamento = @e", "e", Pk_EscolaAgrupamento)
            If dt.Rows.Count = 0 Then Return
            _morada = Db.Str(dt.Rows(0), "morada")
            _idCodigoPostal = Db.I(dt.Rows(0), "fk_codigopostal")
            _codigoMISI = Db.I(dt.Rows(0), "codigomisi")
        End Sub

        ''' <summary>
        ''' Each of the three properties calls LeDados first. The first one read pays for the single
        ''' query, and the others return the cached fields.
        ''' </summary>
        Public ReadOnly Property Morada As String
            Get
                LeDados()
                Return _morada
            End Get
        End Property

        Public ReadOnly Property Id_CodigoPostal As Integer
            Get
                LeDados()
                Return _idCodigoPostal
            End Get
        End Property

        Public ReadOnly Property CodigoEscolaMISI As Integer
            Get
                LeDados()
                Return _codigoMISI
            End Get
        End Property
    End Class

End Namespace

Namespace InovarServices.DALDTOs.ProvasEquivFreq

    Partial Public Class DTODisciplinaProvaEquiv
        ''' <summary>
        ''' Nothing means the code has not been read yet. After the first access the value is
        ''' cached, including 0, and it is not re-read even if FK_Disciplina changes later.
        ''' </summary>
        Private _codigo As Integer?

        ''' <summary>The official code of the subject (disciplina.codigo); 0 when it has none.</summary>
        Public ReadOnly Property Codigo As Integer
            Get
                If Not _codigo.HasValue Then _codigo = Db.Int("SELECT coalesce(codigo, 0) FROM disciplina WHERE pk_disciplina = @d", "d", FK_Disciplina)
                Return _codigo.Value
            End Get
        End Property
    End Class

End Namespace

Namespace InovarServices.GLOBAL_

    ''' <summary>Edits a school of the group: its name, address, postal code and MISI code.</summary>
    Public Class JAdicionarEscolaDaUnidadeOrganica
        Inherits Form

        ''' <summary>The school being edited (escolaagrupamento).</summary>
        Public Property _PK_EscolaAgrupamento As Integer

        ''' <summary>Raised after the school was saved.</summary>
        Public Event EscolaAlterada()

        Private ReadOnly _nome As New TextBox()
        Private ReadOnly _morada As New TextBox()
        Private ReadOnly _cp4 As New TextBox()
        Private ReadOnly _cp3 As New TextBox()
        Private ReadOnly _localidade As New TextBox()
        Private ReadOnly _codigoMISI As New TextBox()
        Private ReadOnly _btGravar As New Button() With {.Text = "Gravar"}
        Private ReadOnly _btCancelar As New Button() With {.Text = "Cancelar"}

        Public Sub New()
            Text = "Escola da unidade orgânica"
            Width = 460
            Height = 300
            ' Each label and field pair takes a 32-pixel row starting at y = 8. The five rows sit
            ' at 8, 40, 72, 104 and 136, and y ends at 168.
            Dim y = 8
            For Each par In {Tuple.Create("Nome", CType(_nome, System.Windows.Forms.Control)), Tuple.Create("Morada", CType(_morada, System.Windows.Forms.Control)), Tuple.Create("Código postal", CType(_cp4, System.Windows.Forms.Control)),
                             Tuple.Create("Localidade", CType(_localidade, System.Windows.Forms.Control)), Tuple.Create("Código MISI", CType(_codigoMISI, System.Windows.Forms.Control))}
                Dim l As New Label() With {.Text = par.Item1}
                l.SetBounds(8, y + 3, 100, 20)
                par.Item2.SetBounds(112, y, 320, 24)
                Controls.Add(l)
                Controls.Add(par.Item2)
                y += 32
            Next
            _cp4.Width = 60
            ' The postal code is the third row (y = 72). _cp4 is narrowed to 60 pixels at x = 112,
            ' ending at 172, so _cp3 sits beside it at x = 180 and shares its label.
            _cp3.SetBounds(180, 72, 50, 24)
            Controls.Add(_cp3)
            ' The buttons go 8 pixels below the last row: y = 168 + 8 = 176.
            _btGravar.SetBounds(240, y + 8, 90, 28)
            _btCancelar.SetBounds(340, y + 8, 90, 28)
            Controls.Add(_btGravar)
            Controls.Add(_btCancelar)
            AddHandler _btGravar.Click, Sub() Gravar()
            AddHandler _btCancelar.Click, Sub() Close()
        End Sub

        ''' <summary>Fills the fields from the school's record.</summary>
        Public Sub PopulateForm()
            ' The LEFT JOIN still loads a school with no postal code, leaving the postal code and
            ' locality fields blank.
            Dim dt = Db.Q("SELECT coalesce(e.nome, '') AS nome, coalesce(e.morada, '') AS morada, coalesce(e.codigomisi, 0) AS codigomisi, " &
                          "coalesce(cp.cp4, '') AS cp4, coalesce(cp.cp3, '') AS cp3, coalesce(cp.localidade, '') AS localidade " &
                          "FROM escolaagrupamento e LEFT JOIN codigopostal cp ON cp.pk_codigopostal = e.fk_codigopostal WHERE e.pk_escolaagrupamento = @e", "e", _PK_EscolaAgrupamento)
            If dt.Rows.Count = 0 Then Return
            Dim r = dt.Rows(0)
            _nome.Text = Db.Str(r, "nome")
            _morada.Text = Db.Str(r, "morada")
            _cp4.Text = Db.Str(r, "cp4")
            _cp3.Text = Db.Str(r, "cp3")
            _localidade.Text = Db.Str(r, "localidade")
            ' A MISI code of 0 is shown as empty. Gravar turns an empty or non-numeric entry back
            ' into NULL, since Val returns 0 for it.
            _codigoMISI.Text = If(Db.I(r, "codigomisi") = 0, "", CStr(Db.I(r, "codigomisi")))
        End Sub

        ''' <summary>Saves the fields (the postal code as a record of codigopostal, reused when it exists) and tells the listeners.</summary>
        Private Sub Gravar()
            Dim idCp = 0
            ' A postal code record is looked up or created only when the first part is filled.
            ' Otherwise fk_codigopostal is saved as NULL.
            If _cp4.Text.Trim() <> "" Then
                ' Matches cp4 exactly and cp3 with NULL treated as "". The locality is not
                ' compared, so a reused record keeps its stored locality, and the typed one is
                ' used only on insert. When several records match, the lowest key wins.
                idCp = Db.Int("SELECT pk_codigopostal FROM codigopostal WHERE cp4 = @c4 AND coalesce(cp3, '') = @c3 ORDER BY pk_codigopostal LIMIT 1", "c4", _cp4.Text.Trim(), "c3", _cp3.Text.Trim())
                If idCp = 0 Then
                    ' RETURNING gives the key of the new row, so no second lookup is needed.
                    idCp = Db.Int("INSERT INTO codigopostal (cp4, cp3, localidade) VALUES (@c4, @c3, @l) RETURNING pk_codigopostal",
                                  "c4", _cp4.Text.Trim(), "c3", _cp3.Text.Trim(), "l", _localidade.Text.Trim())
                End If
            End If
            ' Val reads the leading digits, so "1234x" saves as 1234 and "x" saves as NULL.
            Db.X("UPDATE escolaagrupamento SET nome = @n, morada = @m, fk_codigopostal = @cp, codigomisi = @c WHERE pk_escolaagrupamento = @e",
                 "n", _nome.Text.Trim(), "m", _morada.Text.Trim(), "cp", If(idCp = 0, CObj(Nothing), idCp), "c", If(Val(_codigoMISI.Text) = 0, CObj(Nothing), CInt(Val(_codigoMISI.Text))), "e", _PK_EscolaAgrupamento)
            ' Raised before Close, so listeners can refresh while the form is still open.
            RaiseEvent EscolaAlterada()
            Close()
        End Sub

    End Class

End Namespace
