' Builds the labels for the school year's periods, binds them to combo boxes, and works out which
' period is active. GetLabledPeriods gathers short period names from the year's semester and
' trimester organizations, or uses fixed labels when the school does not use semesters, and caches
' the result per year. SetDataSourcePeriodos turns those labels into a two-column table, caches
' that too, and binds a copy of it. GetPeriodAtivo reads the organizations again on every call.
' Cache reads and writes share one lock, but building happens outside it, so two callers can build
' the same year at once and the later write wins.
Imports InovarDal.IdentOrmModel
Imports InovarDal.DataAcessFactorys
Imports Gizmox.WebGUI.Forms
''' <summary>
''' All three cache fields are Shared; the table and the labels are rebuilt when the caller's
''' school year differs from the one they were built for, or after FullReset runs.
''' </summary>
Public Class SemestresHelper
    ''' <summary>
    ''' Each method overwrites this flag just before reading it, so it holds the mode of whichever
    ''' school year was evaluated last, not a value tied to the cached year.
    ''' </summary>
    Private Shared Semestres As Boolean
    ''' <summary>
    ''' A period whose list of names came out empty has no key here at all, so callers must not
    ''' assume all four periods are present.
    ''' </summary>
    Private Shared Labels As Dictionary(Of DW.PeriodsEnum, String)
    ''' <summary>
    ''' DTAno and LabelsAno are left as they are, but both readers test their cache for Nothing, so
    ''' the next call rebuilds anyway.
    ''' </summary>
    Public Shared Sub FullReset()
        SyncLock CacheLock
            DT = Nothing
            Labels = Nothing
            Semestres = False
        End SyncLock
    End Sub
    Private Shared DT As DataTable = Nothing
    Private Shared ReadOnly CacheLock As New Object()
    ''' <summary>
    ''' Stays 0 until the first build. Together with a Nothing table, even a year that equals 0
    ''' falls through to a rebuild.
    ''' </summary>
    Private Shared DTAno As Integer
    Private Shared LabelsAno As Integer
    Public Shared Sub SetDataSourcePeriodos(cmb As ComboBox)
        Dim anoLetivo As Integer = SessionHelper.GetFromSession().AnoLectivo.Inteiro
        Dim usaSemestres As Boolean = Vars.SingularCases.EscolaUsaSemestres(anoLetivo)
        Dim tabela As DataTable = Nothing
        SyncLock CacheLock
            ' Only the read happens under the lock. A cache miss leaves tabela as Nothing and the
            ' table is built outside the lock.
            If DTAno = anoLetivo Then tabela = DT
        End SyncLock
        If tabela Is Nothing Then
            Semestres = usaSemestres
            tabela = New DataTable()
            tabela.Columns.Add("key", GetType(Integer))
            tabela.Columns.Add("value", GetType(String))
            tabela.AcceptChanges()


            ' This call can return the shared Labels cache, so the rows come from the same labels
            ' other callers see.
            For Each element In GetLabledPeriods()
                tabela.Rows.Add(element.Key, element.Value)
            Next

            ' The table is shared only once it is full.
            SyncLock CacheLock
                DT = tabela
                DTAno = anoLetivo
            End SyncLock
        End If
        ' A copy is bound so the control never holds the cached table itself, and each combo gets
        ' independent rows.
        cmb.SetDataSource(tabela.Copy(), "Key", "Value")
        cmb.TrySetAutoDropDownWidthAccurate()

        ' The session period is preselected only outside semester mode, as read for the caller's
        ' school year.
        If Not usaSemestres Then cmb.SelectedValue = SessionHelper.GetFromSession().AnoLectivo.Periodo

    End Sub

    Public Shared Function GetLabledPeriods() As Dictionary(Of DW.PeriodsEnum, String)

        Dim anoLetivo As Integer = SessionHelper.GetFromSession().AnoLectivo.Inteiro
        SyncLock CacheLock
            If Labels IsNot Nothing AndAlso LabelsAno = anoLetivo Then Return Labels
        End SyncLock
        ' Reached only on a cache miss for this year, so the mode is evaluated again for this year
        ' before the lists are filled.
        Semestres = Vars.SingularCases.EscolaUsaSemestres(anoLetivo)

        Dim lista = New Dictionary(Of DW.PeriodsEnum, List(Of String))
        lista(DW.PeriodsEnum.Primeiro) = New List(Of String)
        lista(DW.PeriodsEnum.Segundo) = New List(Of String)
        lista(DW.PeriodsEnum.Terceiro) = New List(Of String)
        lista(DW.PeriodsEnum.Aula) = New List(Of String)
        If Semestres Then

            Dim Organizacoes = OrganizacaoFactory.GetByAnoLetivo(anoLetivo)
            ' Only the first available organization of each type counts. Any further organizations
            ' of the same type are ignored.
            Dim Organizacao1 = Organizacoes.FirstOrDefault(Function(x) x.Tipo = Organizacao.TipoOrganizacao.Semestre_1 AndAlso x.Disponivel)

            If Organizacao1 IsNot Nothing Then

                Dim periodos = OrganizacaoFactory.GetPeriodoByIdOrganizacao(Organizacao1.Id)
                For Each Periodo In periodos
                    ' Intercalar periods never produce a label. A PeriodoClassico other than 1 to
                    ' 3 is also dropped here.
                    If Not Periodo.Intercalar Then
                        If Periodo.PeriodoClassico = 1 Then
                            lista(DW.PeriodsEnum.Primeiro).Add(Periodo.DesignacaoCurta)
                        End If
                        If Periodo.PeriodoClassico = 2 Then
                            lista(DW.PeriodsEnum.Segundo).Add(Periodo.DesignacaoCurta)
                        End If
                        If Periodo.PeriodoClassico = 3 Then
                            lista(DW.PeriodsEnum.Terceiro).Add(Periodo.DesignacaoCurta)
                        End If

                    End If
                Next
            End If

            Dim Organizacao2 = Organizacoes.FirstOrDefault(Function(x) x.Tipo = Organizacao.TipoOrganizacao.Semestre_2 AndAlso x.Disponivel)

            If Organizacao2 IsNot Nothing Then

                Dim periodos = OrganizacaoFactory.GetPeriodoByIdOrganizacao(Organizacao2.Id)
                For Each Periodo In periodos
                    If Not Periodo.Intercalar Then
                        If Periodo.PeriodoClassico = 1 Then
                            lista(DW.PeriodsEnum.Primeiro).Add(Periodo.DesignacaoCurta)
                        End If
                        If Periodo.PeriodoClassico = 2 Then
                            lista(DW.PeriodsEnum.Segundo).Add(Periodo.DesignacaoCurta)
                        End If
                        If Periodo.PeriodoClassico = 3 Then
                            lista(DW.PeriodsEnum.Terceiro).Add(Periodo.DesignacaoCurta)
                        End If

                    End If
                Next
            End If
            ' Only the trimester organization maps PeriodoClassico 0 to Aula, so in semester mode
            ' Aula gets names only from this source.
            Dim Organizacao3 = Organizacoes.FirstOrDefault(Function(x) x.Tipo = Organizacao.TipoOrganizacao.Trimestre AndAlso x.Disponivel)

            If Organizacao3 IsNot Nothing Then

                Dim periodos = OrganizacaoFactory.GetPeriodoByIdOrganizacao(Organizacao3.Id)
                For Each Periodo In periodos
                    If Not Periodo.Intercalar Then
                        If Periodo.PeriodoClassico = 1 Then
                            lista(DW.PeriodsEnum.Primeiro).Add(Periodo.DesignacaoCurta)
                        End If
                        If Periodo.PeriodoClassico = 2 Then
                            lista(DW.PeriodsEnum.Segundo).Add(Periodo.DesignacaoCurta)
                        End If
                        If Periodo.PeriodoClassico = 3 Then
                            lista(DW.PeriodsEnum.Terceiro).Add(Periodo.DesignacaoCurta)
                        End If
                        If Periodo.PeriodoClassico = 0 Then
                            lista(DW.PeriodsEnum.Aula).Add(Periodo.DesignacaoCurta)
                        End If
                    End If
                Next
            End If

        Else

            ' Aula gets no label in this mode, so it is dropped from the result below.
            lista(DW.PeriodsEnum.Primeiro).Add("1º P")
            lista(DW.PeriodsEnum.Segundo).Add("2º P")
            lista(DW.PeriodsEnum.Terceiro).Add("3º P")


        End If
        Dim list2 = New Dictionary(Of DW.PeriodsEnum, String)

        ' Names are joined in the order they were added: first semester, then second, then
        ' trimester. For example, "1S" and "2S" both mapped to period 1 give the label "1S/2S".
        For Each item In lista
            If item.Value.Any Then
                list2(item.Key) = String.Join("/", item.Value)
            End If
        Next
        ' The new dictionary replaces any previous one. Callers that hit the cache receive this
        ' same instance.
        SyncLock CacheLock
            Labels = list2
            LabelsAno = anoLetivo
        End SyncLock
        Return list2

    End Function


    ''' <summary>
    ''' Not cached. It queries the organizations on every call and falls back to the session's
    ''' period when semester mode is off or no organization gives an answer.
    ''' </summary>
    Public Shared Function GetPeriodAtivo() As DW.PeriodsEnum
        Dim session = SessionHelper.GetFromSession()
        Dim anoLetivo As Integer = session.AnoLectivo.Inteiro
        Semestres = Vars.SingularCases.EscolaUsaSemestres(anoLetivo)
        If Semestres Then
            Dim Organizacoes = OrganizacaoFactory.GetByAnoLetivo(anoLetivo)
            ' The second semester is checked before the first, so an active period there takes
            ' precedence.
            Dim Organizacao1 = Organizacoes.FirstOrDefault(Function(x) x.Tipo = Organizacao.TipoOrganizacao.Semestre_2 AndAlso x.Disponivel)
            If Organizacao1 IsNot Nothing Then

                Dim periodos = OrganizacaoFactory.GetPeriodoByIdOrganizacao(Organizacao1.Id)
                Dim Periodo = periodos.FirstOrDefault(Function(x) x.Ativo)
                ' An available organization with no active period ends the search with Primeiro at
                ' once. Later organizations are not consulted.
                If Periodo Is Nothing Then Return DW.PeriodsEnum.Primeiro

                ' An active period whose PeriodoClassico is outside 1 to 3 matches none of these,
                ' so control moves on to the first semester.
                If Periodo.PeriodoClassico = 1 Then
                    Return DW.PeriodsEnum.Primeiro
                End If
                If Periodo.PeriodoClassico = 2 Then
                    Return DW.PeriodsEnum.Segundo
                End If
                If Periodo.PeriodoClassico = 3 Then
                    Return DW.PeriodsEnum.Terceiro
                End If


            End If
            Dim Organizacao2 = Organizacoes.FirstOrDefault(Function(x) x.Tipo = Organizacao.TipoOrganizacao.Semestre_1 AndAlso x.Disponivel)
            If Organizacao2 IsNot Nothing Then

                Dim periodos = OrganizacaoFactory.GetPeriodoByIdOrganizacao(Organizacao2.Id)
                Dim Periodo = periodos.FirstOrDefault(Function(x) x.Ativo)


                If Periodo Is Nothing Then Return DW.PeriodsEnum.Primeiro

                If Periodo.PeriodoClassico = 1 Then
                    Return DW.PeriodsEnum.Primeiro
                End If
                If Periodo.PeriodoClassico = 2 Then
                    Return DW.PeriodsEnum.Segundo
                End If
                If Periodo.PeriodoClassico = 3 Then
                    Return DW.PeriodsEnum.Terceiro
                End If

            End If
            Dim Organizacao3 = Organizacoes.FirstOrDefault(Function(x) x.Tipo = Organizacao.TipoOrganizacao.Trimestre AndAlso x.Disponivel)
            If Organizacao3 IsNot Nothing Then

                Dim periodos = OrganizacaoFactory.GetPeriodoByIdOrganizacao(Organizacao3.Id)
                Dim Periodo = periodos.FirstOrDefault(Function(x) x.Ativo)

                ' As with the semesters, a trimester organization with no active period gives
                ' Primeiro rather than the session's period.
                If Periodo Is Nothing Then Return DW.PeriodsEnum.Primeiro

                If Periodo.PeriodoClassico = 1 Then
                    Return DW.PeriodsEnum.Primeiro
                End If
                If Periodo.PeriodoClassico = 2 Then
                    Return DW.PeriodsEnum.Segundo
                End If
                If Periodo.PeriodoClassico = 3 Then
                    Return DW.PeriodsEnum.Terceiro
                End If
                If Periodo.PeriodoClassico = 0 Then
                    Return DW.PeriodsEnum.Aula
                End If
            End If
            ' Reached when no available organization returned a period. Either none exists, or
            ' every active period had an unmapped PeriodoClassico.
            Return session.AnoLectivo.Periodo
        Else
            Return session.AnoLectivo.Periodo
        End If

    End Function

End Class
