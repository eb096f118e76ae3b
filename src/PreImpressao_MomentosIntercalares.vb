' Lets the user pick an interim assessment moment before a report is printed, and passes the
' chosen moment to the print options. On load it reads the selected classes from the session
' report and gathers the matching term structure. It fills the combo with one row per interim
' moment and keeps those moment objects so Print can find the chosen one by Id. The flag set
' through OpcionalMethod only takes effect if it is set before the Load handler runs. BadDataOn
' reports an error while nothing is selected.
Imports System.Collections.Generic
Imports InovarDal.IdentOrmModel
Imports InovarDal
Imports InovarDal.DataStructRegular
Imports Gizmox.WebGUI.Forms
Imports System.Data
Imports System.Linq
Imports InovarMais.Core.Web
Imports InovarServices
Imports InovarServices.PeriodosConfiguraveis

Public Class PreImpressao_MomentosIntercalares
    Inherits UserControlBase
    Implements ImPrePrintable

    ''' <summary>
    ''' Interim moments shown in the combo, kept so Print can map the selected Id back to the
    ''' object; it is cleared at the start of every load.
    ''' </summary>
    Private lMomentos As New List(Of InovarDal.IdentOrmModel.OrganizacaoPeriodo)
    Private _allMomentos As Boolean = False

    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Dim l As New List(Of String)
        If cmbPeriodo.SelectedValue Is Nothing Then
            l.Add("Tem que selecionar um " & Resources.Lang.Periodo.ToLower & ".")
        End If

        Return l
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' If no kept moment has the selected Id, the option is set to Nothing.
        opcoes.MomentoIntercalar = lMomentos.FirstOrDefault(Function(x) x.Id = CInt(cmbPeriodo.SelectedValue))
    End Sub

    Public Sub New()

        Me.InitializeComponent()

        If Not Me.DesignMode Then
            Me.gb.SetFormatText(Resources.Lang.Periodo)
        End If
    End Sub

    Private Sub PreImpressao_Periodo_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim shh = SessionHelper.GetFromSession()
        Dim shh_report = shh.Report

        'As turmas correspondem às turmas das notas, logo podemos retirar a turma 0
        If shh_report.Turmas.ContainsKey(0) Then
            ' This removes key 0 from the session's own dictionary, not from a copy.
            shh_report.Turmas.Remove(0)
        End If

        Dim turmas = New Dictionary(Of Int32, String)

        If shh_report.Turmas.Any Then
            ' turmas now refers to the session dictionary itself.
            turmas = shh_report.Turmas
        Else
            ' With no classes listed, it falls back to the report's single class, with an empty
            ' name.
            turmas(shh_report.FK_Turma) = ""
        End If

        'Determinar organização única para o conjunto de turmas selecionadas
        lMomentos.Clear()
        Dim dt = New DataTable
        dt.SetStructure()

        ' With the flag set, every moment of every organization available for the school year is
        ' offered, with no date check.
        If _allMomentos Then
            'Escolher todos os momentos de todas as organizações disponíveis
            Dim l = PeriodosLetivosConfiguraveisService.GetDisponiveisByAnoLetivo(shh.AnoLectivo.Inteiro, True)
            AddMomentosToDT(dt, l.SelectMany(Function(x) x.Periodos).ToList, False) 'todos os momentos

        Else
            ' A single class uses its own configured periods, ordered by start, and interim
            ' moments without a date are skipped.
            If turmas.Count = 1 Then
                'caso seja só uma vê se tem datas de intercalares
                Dim extraTurmaConfig = (New DadosExtraTurmaService).[Get](Of ConfigTurmaAvaliacaoSemestres)(turmas.First.Key)

                If extraTurmaConfig IsNot Nothing AndAlso extraTurmaConfig.Periodos IsNot Nothing Then
                    'tem que ter datas intercalares
                    AddMomentosToDT(dt, extraTurmaConfig.Periodos.OrderBy(Function(x) x.Inicio).ToList, True)
                End If

            Else

                'verifica se o conjunto de turmas são da mesma organizacao
                Dim lOrganizacoes As New List(Of Int32)
                For Each shItem In turmas
                    Dim extraTurmaConfig = (New DadosExtraTurmaService).[Get](Of ConfigTurmaAvaliacaoSemestres)(shItem.Key)

                    If extraTurmaConfig IsNot Nothing AndAlso extraTurmaConfig.IsOrganizacaoValida Then
                        lOrganizacoes.Add(extraTurmaConfig.IdOrganizacao)
                    End If
                Next

                ' For example, three classes in organizations 4, 4 and 7 give two distinct values,
                ' so the user is warned and the combo is never bound.
                If lOrganizacoes.Distinct.Count > 1 Then
                    MyMsg.W("Existem turmas selecionadas com organizações letivas diferentes." &
                            Chr(13) & Chr(10) &
                            "Para poder gerar o relatório em massa, deverão ser selecionadas turmas com a mesma organização.")
                    Return
                End If


                'Todas as turmas são da mesma organização
                If lOrganizacoes.Count > 0 Then
                    ' Classes without a valid configuration were never added, so if none is valid
                    ' the combo is bound to an empty table.
                    Dim org = PeriodosLetivosConfiguraveisService.GetById(lOrganizacoes.First, True)
                    AddMomentosToDT(dt, org.Periodos, False) 'Todos os períodos
                End If
            End If
        End If

        ' Each row holds the interim Id under Key and the label under Value.
        Me.cmbPeriodo.SetDataSource(dt, "Key", "Value")
    End Sub

    Private Sub AddMomentosToDT(ByRef dt As DataTable, momentos As List(Of OrganizacaoPeriodo), verificaDataIntercalares As Boolean)
        ' Each non-interim moment is a base, and its interim moments are those whose
        ' IdOrganizacaoPeriodoBase equals its Id, ordered by end date.
        For Each momento In momentos.FindAll(Function(x) x.Intercalar = False)

            ' E numbers the interim moments within one base. Skipped ones use no number, so two
            ' dated interim moments under "1.º Período" become "(1ª Intercalar)" and "(2ª
            ' Intercalar)".
            Dim E = 1
            For Each intercalar In momentos.FindAll(Function(x) x.IdOrganizacaoPeriodoBase = momento.Id AndAlso x.Intercalar = True).OrderBy(Function(x) x.Fim)

                If verificaDataIntercalares Then
                    ' A year of 1900 or earlier is treated as having no date.
                    If intercalar.Fim.Year <= 1900 Then
                        'sem data de realização e não permite acesso
                        Continue For
                    End If
                End If

                dt.Rows.Add(intercalar.Id, momento.Designacao & " (" & E & "ª Intercalar)")
                ' The short label is written onto the moment object, which Print later hands on.
                intercalar.DesignacaoExtensaIntercalarCurta = momento.Designacao & " (" & E & ".ª I)"
                lMomentos.Add(intercalar)
                E += 1
            Next

        Next
    End Sub


    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
        ' Only a Boolean first argument changes the flag; anything else is ignored.
        If param.HasItems AndAlso param(0).[GetType] Is GetType(Boolean) Then
            _allMomentos = param(0)
        End If
    End Sub
End Class
