' Offers the user one or more periods to tick before a report is printed. On load it reads the
' school year from the session and picks a mode: either three fixed numbered periods, or the
' periods of an organisation, gathered from every organisation available for the year or from each
' class's semester configuration. When more than one organisation is found, a combo lets the user
' switch between them. Each grid row's Tag holds the value that Print collects, so BadDataOn and
' Print rely on Load having filled the grid first.
Imports Gizmox.WebGUI.Forms
Imports InovarDal
Imports InovarDal.IdentOrmModel
Imports InovarDal.DataAcessFactorys
Imports InovarDal.DataStructRegular
Imports EnsinoBasico.Vars
Imports EnsinoBasico.Resources

Public Class PreImpressao_PeriodosVarios
  Implements ImPrePrintable

  ''' <summary>
  ''' Set in Load and read by Print, so that the casts of row Tags match what Load put there:
  ''' integers when False, OrganizacaoPeriodo objects when True.
  ''' </summary>
  Private _usaSemestres As Boolean = False
  ''' <summary>
  ''' Organisations found in Load, with their Periodos already assigned; the combo handler looks
  ''' them up here by Id.
  ''' </summary>
  Private _momentos As List(Of Organizacao)

  Public Sub New()
    InitializeComponent()

    If Not DesignMode Then
      gb.SetFormatText($"Selecione o(s) {Lang.Periodo}(s)")
    End If
  End Sub

  Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
    Dim res As New List(Of String)
    Dim oneChecked As Boolean = False

    ' Stops at the first ticked row; an empty grid leaves oneChecked False, so the message is
    ' returned.
    For Each row As DataGridViewRow In dg.Rows
      If CType(row.Cells(colSelect.Index).Value, Boolean) Then
        oneChecked = True
        Exit For
      End If
    Next

    If Not oneChecked Then
      res.Add($"Tem de selecionar um {Lang.Periodo.ToLower()}.")
    End If

    Return res
  End Function

  Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
    If Not _usaSemestres Then
      ' Period numbers come from the ticked rows' Tags in ascending order, e.g. ticking 3 and then
      ' 1 gives [1, 3].
      opcoes.Periodos = (From r As DataGridViewRow In dg.Rows Where(CType(r.Cells(colSelect.Index).Value, Boolean)) Select x = CType(r.Tag, Integer) Order By x).ToList()
    Else
      ' Ticked periods are ordered by their Inicio value.
      opcoes.Momentos = (From r As DataGridViewRow In dg.Rows
                        Where(CType(r.Cells(colSelect.Index).Value, Boolean))
                        Select x = CType(r.Tag, OrganizacaoPeriodo) Order By x.Inicio).ToList()
    End If
  End Sub

  Private Sub PreImpressao_Periodo_Load(sender As Object, e As System.EventArgs) Handles Me.Load
    pnlOrganizacao.Visible = False

    dg.Clear()

    Dim ano As Integer = SessionHelper.GetFromSession().AnoLectivo.Inteiro

    _usaSemestres = SingularCases.EscolaUsaSemestres(ano)

    If Not _usaSemestres Then
      Dim cur As Integer = SessionHelper.GetFromSession().AnoLectivo.Periodo

      ' The first cell is periodo = cur, so only the session's current period starts ticked.
      For periodo As Integer = 1 To 3
        Dim row As Integer = dg.Rows.Add(periodo = cur, periodo.ToStringPeriodo(False))
        dg.Rows(row).Tag = periodo
      Next
    Else
      Dim sDada As SessionHelperReport = SessionHelper.GetFromSession().Report
      Dim turm As Dictionary(Of Integer, String) = sDada.Turmas
      ' With no classes in the report, the single FK_Turma is added with an empty name so the
      ' lookup below has a key.
      If Not sDada.Turmas.Any() Then
        turm(sDada.FK_Turma) = ""
      End If

      _momentos = New List(Of Organizacao)()
      ' A lone key 0 is handled by listing every organisation available for the year, keeping
      ' those with at least one active period.
      If turm.Count = 1 AndAlso turm.FirstOrDefault().Key = 0 Then
        Dim ll As List(Of Organizacao) = OrganizacaoFactory.GetDisponiveisByAnoLetivo(ano)
        If ll IsNot Nothing AndAlso ll.Any() Then
          For Each org As Organizacao In ll
            org.Periodos = OrganizacaoFactory.GetPeriodos((New Integer() {org.Id}).ToList(), False)
            If org.Periodos.Any(Function(x) x.Ativo) Then
              _momentos.Add(org)
            End If
          Next
        End If
      Else
        For Each idTurma As KeyValuePair(Of Integer, String) In turm
          Dim config = InovarServices.DadosExtraTurmaFactory.GetService(sDada.AppItemTurma).Get(Of ConfigTurmaAvaliacaoSemestres)(idTurma.Key)

          ' A class counts only with a valid configuration, and the Any check means classes
          ' sharing an organisation add it once.
          If config IsNot Nothing AndAlso config.IsOrganizacaoValida() AndAlso Not _momentos.Any(Function(m) m.Id = config.IdOrganizacao) Then
            Dim org As Organizacao = OrganizacaoFactory.GetById(config.IdOrganizacao)
            Dim periodos As List(Of OrganizacaoPeriodo) = OrganizacaoFactory.GetPeriodosSemIntercalares(org.Id)
            org.Periodos = periodos
            _momentos.Add(org)
          End If
        Next
      End If

      ' A semester-type organisation, if present, is chosen as the default selection.
      Dim usaSemestres As Boolean = _usaSemestres AndAlso _momentos.Any() AndAlso _momentos.Any(Function(p) p.Tipo = Organizacao.TipoOrganizacao.Semestre)

      If _momentos.Count > 1 Then
        ' The handler is detached while the combo is filled and its index set; the grid is filled
        ' once, further below.
        RemoveHandler cmbOrgs.SelectedValueChanged, AddressOf cmbOrgs_SelectedValueChanged
        Gui.FillCombo(cmbOrgs, _momentos, "Designacao", "Id")

        If usaSemestres Then
          cmbOrgs.SelectedIndex = _momentos.FindIndex(Function(p) p.Tipo = Organizacao.TipoOrganizacao.Semestre)
        Else
          cmbOrgs.SelectedIndex = 0
        End If
        AddHandler cmbOrgs.SelectedValueChanged, AddressOf cmbOrgs_SelectedValueChanged

        pnlOrganizacao.Visible = True
      End If

      If _momentos.Any() Then
        If usaSemestres Then
          FillGridMomentos(_momentos.Find(Function(x) x.Tipo = Organizacao.TipoOrganizacao.Semestre))
        Else
          FillGridMomentos(_momentos.First())
        End If
      End If
    End If

    ' Shrinks the control by each empty slot below four rows, and by the panel when hidden. With
    ' 22-pixel rows, 3 rows and a hidden 30-pixel panel, it shrinks by 52; more than four rows
    ' gives a negative value and the control grows.
    Dim altura As Integer = (4 - dg.Rows.Count) * CInt(dg.RowTemplate.Height)

    If Not pnlOrganizacao.Visible Then
      altura += pnlOrganizacao.Height
    End If

    ' Esticar
    Height -= altura
  End Sub

  Private Sub FillGridMomentos(org As Organizacao)
    dg.Clear()

    ' Rows start ticked when the period is Ativo; Intercalar periods are left out.
    If org IsNot Nothing AndAlso org.Periodos IsNot Nothing AndAlso org.Periodos.Any() Then
      For Each p As OrganizacaoPeriodo In org.Periodos.FindAll(Function(x) Not x.Intercalar)
        Dim row As Integer = dg.Rows.Add(p.Ativo, p.Designacao)
        dg.Rows(row).Tag = p
      Next
    End If
  End Sub

  Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
    ' param(0) retitles the group box; a second entry is shown in the info label, and the height
    ' grows by that label's height.
    If param Is Nothing OrElse param.Length = 0 Then
      Exit Sub
    End If

    gb.Text = param(0)

    If param.Length > 1 Then
      lblInfo.Visible = True
      Height += lblInfo.Height
      lblInfo.Text = param(1)
    End If
  End Sub

  Private Sub cmbOrgs_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbOrgs.SelectedValueChanged
    If Not cmbOrgs.SkipSelectedValueChanged(Of Integer)(False) Then
      ' Refills the grid with the periods of the chosen organisation, found in _momentos by Id.
      Dim idOrg = CInt(cmbOrgs.SelectedValue)

      Dim tt As Organizacao = _momentos.FirstOrDefault(Function(x) x.Id = idOrg)

      If tt IsNot Nothing Then
        FillGridMomentos(tt)
      End If
    End If
  End Sub
End Class
