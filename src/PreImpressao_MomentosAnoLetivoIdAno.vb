' Lets the user pick a period (moment) from the organisations in use in classes and writes it into
' the print options. Load fills both the combo and a private list of moments and preselects an
' active one. Print looks the selected id up in that list. _idAno filters the query only if
' OpcionalMethod sets it before Load runs.
Imports InovarDal.Orm
Imports InovarDal.Orm.OrmStruct
Imports InovarDal.IdentOrmModel
Imports System.Linq
Imports InovarMais.Core.Web
Imports InovarDal.DataAcessFactorys
Imports InovarServices.PeriodosConfiguraveis
Imports EnsinoBasico.Resources

Public Class PreImpressao_MomentosAnoLetivoIdAno
    Inherits UserControlBase
    Implements ImPrePrintable

    ''' <summary>
    ''' Mirrors the combo rows so Print can return the full moment object, not just its key.
    ''' </summary>
    Dim lMomentos As New List(Of OrganizacaoPeriodo)
    Dim _idAno As Integer?

    Public Sub New()
        InitializeComponent()
        If Not Me.DesignMode Then
            Me.gb.SetFormatText(New String() {Lang.Periodo})
        End If
    End Sub

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        If Me.cmbPeriodo.SelectedValue Is Nothing Then
            Return (New String() {"Tem que selecionar um " & Lang.Periodo.ToLower & "."}).ToList
        End If
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.Momento =
        lMomentos.FirstOrDefault(Function(x) x.Id = CInt(Me.cmbPeriodo.SelectedValue))
        opcoes.Periodo = opcoes.Momento.PeriodoClassico
    End Sub

    Private Sub PreImpressao_Periodo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        lMomentos.Clear()
        Dim table As DataTable = New DataTable()
        table.SetStructure()

        ' Stays 0 if no moment is active. If several are active, the last one in sort order wins.
        Dim sel = 0

        'criar fonte de dados com base nos momentos definidos nas configurações de organização pedagógica da instituição
        Dim idOrg = PeriodosLetivosConfiguraveisService.GetIdsOrganizacaoEmUsoNasTurmas(SessionHelper.GetFromSession().AnoLectivo.Inteiro, _idAno)


        If (idOrg.Any()) Then
            Dim lTmp = OrganizacaoFactory.GetPeriodos(idOrg, False)

            ' Ordered by organisation, then start, then id, which also decides which active moment
            ' ends up preselected.
            For Each momento In lTmp.OrderBy(Of Integer)(Function(x) x.IdOrganizacao).ThenBy(Function(x) x.Inicio).ThenBy(Function(x) x.Id)
                table.Rows.Add(momento.Id, momento.Designacao)
                lMomentos.Add(momento)

                If momento.Ativo Then
                    sel = momento.Id
                End If

            Next

        End If

        Me.cmbPeriodo.SetDataSource(table, "Key", "Value")

        If (sel <> 0) Then
            Me.cmbPeriodo.SelectedValue = sel
        End If
  
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod
        ' Only the first element is read. Values of 0 or below leave any earlier id unchanged.
        If param IsNot Nothing AndAlso param.Length <> 0 Then
            Dim aux = Utils.CInteger(param(0))
            If aux > 0 Then
                _idAno = aux
            End If
        End If
    End Sub
End Class
