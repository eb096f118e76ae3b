' Gathers a vocational school's identification, contact, location and report-logo data from the
' data layer into read-only properties, and pushes the report-facing part into DadosComuns.Escola.
' Implementa is the entry point. It loads the school record by ID and resolves each optional
' foreign key through its own lookup entity. It then calls CarregaLogotiposRelatorios before
' writing the name and licence text. The backing properties are assigned only inside these two
' methods and are never cleared, so a value not found on a later call keeps whatever an earlier
' call or its initializer left.
Imports Relatorios.Profissional
Imports i9.Services
Imports InovarBase

Public Class ApplicationHelperEscolaProfissional
#Region "Propriedades"
    ''' <summary>
    ''' Each value lives in a private backing property behind a ReadOnly wrapper, so callers can
    ''' read it but only this class assigns it.
    ''' </summary>
    Private Property _CodigoPostal As String
    Public ReadOnly Property CodigoPostal As String
        Get
            Return _CodigoPostal
        End Get
    End Property

    Private Property _Morada As String
    Public ReadOnly Property Morada As String
        Get
            Return _Morada
        End Get
    End Property

    ''' <summary>
    ''' Placeholder only: Implementa always replaces it with the record's NomeImpressao.
    ''' </summary>
    Private Property _NomeImpressao As String = "Escola Apresentação"
    Public ReadOnly Property NomeImpressao As String
        Get
            Return _NomeImpressao
        End Get
    End Property

    Private Property _NomeOrgaoGestao As String
    Public ReadOnly Property NomeOrgaoGestao As String
        Get
            Return _NomeOrgaoGestao
        End Get
    End Property

    Private Property _EscolaNomeCargoOrgaoGestao As String
    Public ReadOnly Property EscolaNomeCargoOrgaoGestao As String
        Get
            Return _EscolaNomeCargoOrgaoGestao
        End Get
    End Property

    Private Property _NomeServicosAdm As String
    Public ReadOnly Property NomeServicosAdm As String
        Get
            Return _NomeServicosAdm
        End Get
    End Property

    Private Property _EscolaNomeCargoChefeServicos As String
    Public ReadOnly Property EscolaNomeCargoChefeServicos As String
        Get
            Return _EscolaNomeCargoChefeServicos
        End Get
    End Property

    Private Property _Telefone As String
    Public ReadOnly Property Telefone As String
        Get
            Return _Telefone
        End Get
    End Property

    Private Property _Telemovel As String
    Public ReadOnly Property Telemovel As String
        Get
            Return _Telemovel
        End Get
    End Property

    Private Property _Fax As String
    Public ReadOnly Property Fax As String
        Get
            Return _Fax
        End Get
    End Property

    Private Property _Email As String
    Public ReadOnly Property Email As String
        Get
            Return _Email
        End Get
    End Property

    Private Property _Freguesia As String
    Public ReadOnly Property Freguesia As String
        Get
            Return _Freguesia
        End Get
    End Property

    Private Property _Concelho As String
    Public ReadOnly Property Concelho As String
        Get
            Return _Concelho
        End Get
    End Property

    Private Property _Distrito As String
    Public ReadOnly Property Distrito As String
        Get
            Return _Distrito
        End Get
    End Property

    Private Property _NIF As String
    Public ReadOnly Property NIF As String
        Get
            Return _NIF
        End Get
    End Property

    ''' <summary>
    ''' Also a placeholder: every branch of the EscolaPrivada check in Implementa assigns _Nome, so
    ''' this default never survives a call.
    ''' </summary>
    Private Property _Nome As String = "Escola Apresentação"
    Public ReadOnly Property Nome As String
        Get
            Return _Nome
        End Get
    End Property

    Private Property _CodigoMISI As String
    Public ReadOnly Property CodigoMISI As String
        Get
            Return _CodigoMISI
        End Get
    End Property

    Private Property _EscolaImprimeFreguesiaMapas As Boolean
    Public ReadOnly Property EscolaImprimeFreguesiaMapas As Boolean
        Get
            Return _EscolaImprimeFreguesiaMapas
        End Get
    End Property

    Private Property _EscolaConcelhoFreguesiaImprimir As String
    Public ReadOnly Property EscolaConcelhoFreguesiaImprimir As String
        Get
            Return _EscolaConcelhoFreguesiaImprimir
        End Get
    End Property

    ''' <summary>
    ''' Raw logo bytes from ImagensService; the DataTable and the DadosComuns.Escola logos are both
    ''' derived from this object.
    ''' </summary>
    Private Property _LogotiposRelatoriosProfissional As InovarProfissionalDAL.DALDTOs.DTOLogotiposRelatoriosByte
    Public ReadOnly Property LogotiposRelatoriosProfissional As InovarProfissionalDAL.DALDTOs.DTOLogotiposRelatoriosByte
        Get
            Return _LogotiposRelatoriosProfissional
        End Get
    End Property

    Private Property _LogotiposRelatoriosDataTable As DataTable
    Public ReadOnly Property LogotiposRelatoriosDataTable As DataTable
        Get
            Return _LogotiposRelatoriosDataTable
        End Get
    End Property

    ''' <summary>
    ''' Labels of logos whose assignment to DadosComuns.Escola threw. It is recreated on each load,
    ''' so it reflects only the latest call.
    ''' </summary>
    Private Property _LogotiposDanificados As List(Of String)
    Public ReadOnly Property LogotiposDanificados As List(Of String)
        Get
            Return _LogotiposDanificados
        End Get
    End Property
#End Region


    ''' <summary>
    ''' Copies the school's scalar fields first, resolves the lookups, then loads logos. It finally
    ''' publishes company, licence and name to DadosComuns.Escola and may overwrite the licence
    ''' strings in _App.Config_profissional.
    ''' </summary>
    Public Sub Implementa(ID_escola As Integer, _App As ApplicationHelper)

        Dim _EscolaProfissional As New InovarProfissionalDAL.DAL.Escola(ID_escola)
        Dim _SASE As New InovarProfissionalDAL.DALSASE.SASEService
        Dim _IDALEscola As New InovarProfissionalDAL.DAL.EscolaService()
        With _EscolaProfissional
            _Morada = .Morada
            _NomeImpressao = .NomeImpressao
            _NomeOrgaoGestao = .NomeOrgaoGestao
            _NomeServicosAdm = .NomeServicosAdm
            _Telefone = .Telefone
            _Telemovel = .Telemovel
            _Fax = .Fax
            _Email = .Email

            ' Each lookup below runs only when its key is set and the fetched entity is not new
            ' (IsNew false); otherwise the field keeps its previous value, which on a first call
            ' is Nothing.
            If .Fk_CodigoPostalHasValue Then
                Dim _CodPostal As New InovarDal.DALMISI.T_Codigos_Postai(.Fk_CodigoPostal)
                If Not _CodPostal.IsNew Then
                    Dim v_Codigo As String = ""
                    Dim v_CP3 As String = ""
                    Dim v_Localidade As String = ""
                    Dim v_CodigoPostal As String = ""
                    ' Database nulls become empty strings so the concatenation below never meets
                    ' DBNull.
                    If _CodPostal.Codigo IsNot DBNull.Value Then v_Codigo = _CodPostal.Codigo
                    If _CodPostal.CP3 IsNot DBNull.Value Then v_CP3 = _CodPostal.CP3
                    If _CodPostal.Localidade IsNot DBNull.Value Then v_Localidade = _CodPostal.Localidade

                    ' Codigo "4700", CP3 "123", Localidade "Lugar" gives "4700-123 Lugar"; with
                    ' CP3 empty it gives "4700 Lugar"; with all three empty the result is a single
                    ' space.
                    v_CodigoPostal = v_Codigo
                    If v_CP3 <> "" Then v_CodigoPostal += "-" & v_CP3
                    v_CodigoPostal += " " & v_Localidade
                    _CodigoPostal = v_CodigoPostal


                End If
            End If

            If .Fk_OrgaoGestaoHasValue Then
                Dim _OrgaoGestao As New InovarProfissionalDAL.DAL.OrgaoGestao(.Fk_OrgaoGestao)
                If Not _OrgaoGestao.IsNew Then
                    _EscolaNomeCargoOrgaoGestao = _OrgaoGestao.Descricao
                End If
            End If

            If .Fk_ServicosAdmHasValue Then
                Dim _ServicoAdmin As New InovarProfissionalDAL.DAL.Sae(.Fk_ServicosAdm)
                If Not _ServicoAdmin.IsNew Then
                    _EscolaNomeCargoChefeServicos = _ServicoAdmin.Descricao
                End If
            End If

            If .Fk_FreguesiaHasValue Then
                Dim _FreguesiaMisi As New InovarDal.DALMISI.Freguesias_Misi(.Fk_Freguesia)
                If Not _FreguesiaMisi.IsNew Then
                    _Freguesia = _FreguesiaMisi.Freguesia
                End If
            End If
            If .Fk_ConcelhoHasValue Then
                Dim _ConcelhoMisi As New InovarDal.DALMISI.Concelhos_Misi(.Fk_Concelho)
                If Not _ConcelhoMisi.IsNew Then
                    _Concelho = _ConcelhoMisi.Concelho
                End If
            End If

            If .Fk_DistritoHasValue Then
                Dim _DistritoMisi As New InovarDal.DALMISI.Distritos_Misi(.Fk_Distrito)
                If Not _DistritoMisi.IsNew Then
                    _Distrito = _DistritoMisi.Distrito
                End If
            End If

            If .NifHasValue Then
                _NIF = .Nif
            End If

            ' Only an explicit True reads the private-school MISI table; False and a missing value
            ' both use the public-school table and code lookup.
            If .EscolaPrivadaHasValue Then
                If .EscolaPrivada Then
                    Dim _EscolaPrivada As New InovarProfissionalDAL.DAL.EscolasPrivadoMISI(.Fk_EscolaMISI)
                    _Nome = _EscolaPrivada.Designacao

                    _CodigoMISI = _IDALEscola.DaCodigoEscolaPrivadaMISI(.Fk_EscolaMISI)
                Else
                    Dim _EscolaPublica As New InovarProfissionalDAL.DAL.EscolasMISI(.Fk_EscolaMISI)
                    _Nome = _EscolaPublica.Nome
                    _CodigoMISI = _IDALEscola.DaCodigoEscolaMISI(.Fk_EscolaMISI)
                End If
            Else
                Dim _escolaPubica As New InovarProfissionalDAL.DAL.EscolasMISI(.Fk_EscolaMISI)
                _Nome = _escolaPubica.Nome
                _CodigoMISI = _IDALEscola.DaCodigoEscolaMISI(.Fk_EscolaMISI)
            End If

            ' Without a value the flag keeps its previous value, False on a first call.
            If .ImprimeFreguesiaNosMapasHasValue Then
                _EscolaImprimeFreguesiaMapas = .ImprimeFreguesiaNosMapas
            End If

            _EscolaConcelhoFreguesiaImprimir = .LocalidadeImpressao
            ' Runs before the DadosComuns name and licence lines, and itself writes the logo
            ' fields of DadosComuns.Escola.
            CarregaLogotiposRelatorios(ID_escola)
            ' When licence display is enabled, the shared config's company and licensee texts are
            ' replaced; the licensee text embeds the print name read above.
            If _App.Config_profissional.MostraLicencaNosRelatorios Then
                _App.Config_profissional.NomeEmpresaNosRelatorios = "Exemplo Software"
                _App.Config_profissional.LicenciadoNosRelatorios = "Licenciado a " & _NomeImpressao
            End If
            ' These values come from the config after the possible overwrite above, so the report
            ' shows the replaced texts when licence display is on.
            DadosComuns.Escola.Empresa = _App.Config_profissional.NomeEmpresaNosRelatorios
            DadosComuns.Escola.EscolaLicenciada = _App.Config_profissional.LicenciadoNosRelatorios
            DadosComuns.Escola.Nome = _NomeImpressao

            ' True only when the NIF read above equals the single listed value; if NifHasValue was
            ' false on every call, NIF is Nothing and the check is False.
            DadosComuns.Escola.AjustarLogotiposComMuitaInformacao = {"511275803"}.Contains(NIF)
        End With
    End Sub

    ''' <summary>
    ''' Fetches the logo bytes, lays them out as one DataTable row, then assigns each to
    ''' DadosComuns.Escola, recording any that throw.
    ''' </summary>
    Private Sub CarregaLogotiposRelatorios(Escola As Integer)
        Dim _DALImagens As New InovarProfissionalDAL.DAL.ImagensService
        _LogotiposRelatoriosProfissional = _DALImagens.DaLogotiposRelatoriosByte(Escola)

        ' A fresh table is built on every call, so repeated loads do not accumulate rows.
        _LogotiposRelatoriosDataTable = New Data.DataTable
        _LogotiposRelatoriosDataTable.Columns.Add("MinisterioEducacao", GetType(Byte()))
        _LogotiposRelatoriosDataTable.Columns.Add("MinisterioTrabalho", GetType(Byte()))
        _LogotiposRelatoriosDataTable.Columns.Add("EscolaDireita", GetType(Byte()))
        _LogotiposRelatoriosDataTable.Columns.Add("EscolaEsquerda", GetType(Byte()))
        _LogotiposRelatoriosDataTable.Columns.Add("Rodape", GetType(Byte()))
        _LogotiposRelatoriosDataTable.Columns.Add("SoMinisterioEducacao", GetType(Byte()))
        _LogotiposRelatoriosDataTable.Columns.Add("SoMinisterioTrabalho", GetType(Byte()))
        _LogotiposRelatoriosDataTable.Columns.Add("POPH", GetType(Byte()))

        Dim v_LogotipoEscolaDireita As Byte() = Nothing
        Dim v_LogotipoEscolaEsquerda As Byte() = Nothing
        ' The school logo fills exactly one side: the right column when LogotipoEscola_Direita is
        ' True, otherwise the left; the other side stays Nothing.
        If _LogotiposRelatoriosProfissional.LogotipoEscola_Direita Then
            v_LogotipoEscolaDireita = _LogotiposRelatoriosProfissional.Logotipo_Escola
        Else
            v_LogotipoEscolaEsquerda = _LogotiposRelatoriosProfissional.Logotipo_Escola
        End If

        ' The flag is True only when both ministry logos exist. In that case the two "So" columns
        ' are Nothing. With ME present and MT missing, the flag is False: SoMinisterioEducacao
        ' gets the ME bytes, and SoMinisterioTrabalho gets MT, which is Nothing.
        Dim v_MostrarApenasLogosME_MT = False
        If Not _LogotiposRelatoriosProfissional.Logotipo_ME Is Nothing And
            Not _LogotiposRelatoriosProfissional.Logotipo_MT Is Nothing Then
            v_MostrarApenasLogosME_MT = True
        End If

        ' Values are given in column order. FSE fills both Rodape and POPH, and IIf returns
        ' Object, which the Byte() columns accept.
        _LogotiposRelatoriosDataTable.Rows.Add(_LogotiposRelatoriosProfissional.Logotipo_ME,
                                       _LogotiposRelatoriosProfissional.Logotipo_MT,
                                       v_LogotipoEscolaDireita,
                                       v_LogotipoEscolaEsquerda,
                                       _LogotiposRelatoriosProfissional.Logotipo_FSE,
                                       IIf(v_MostrarApenasLogosME_MT, Nothing, _LogotiposRelatoriosProfissional.Logotipo_ME),
                                       IIf(v_MostrarApenasLogosME_MT, Nothing, _LogotiposRelatoriosProfissional.Logotipo_MT),
                                       _LogotiposRelatoriosProfissional.Logotipo_FSE)
        ' Marks the single row as Unchanged, so the table holds no pending row state.
        _LogotiposRelatoriosDataTable.AcceptChanges()

        ' Each assignment is wrapped on its own, so one failing logo does not stop the others from
        ' loading.
        _LogotiposDanificados = New List(Of String)
        Try
            DadosComuns.Escola.LogotipoDireita = v_LogotipoEscolaDireita
        Catch ex As Exception
            _LogotiposDanificados.Add(" » Logotipo Escola")
        End Try
        Try
            DadosComuns.Escola.LogotipoEsquerda = v_LogotipoEscolaEsquerda
        Catch ex As Exception
            ' Both school-logo sides report under one label, so the check keeps it from being
            ' listed twice.
            If Not _LogotiposDanificados.Contains(" » Logotipo Escola") Then
                _LogotiposDanificados.Add(" » Logotipo Escola")
            End If
        End Try

        Try
            DadosComuns.Escola.LogotipoMinisterioEducacao = _LogotiposRelatoriosProfissional.Logotipo_ME
        Catch ex As Exception
            _LogotiposDanificados.Add(" » Logotipo ME")
        End Try
        Try
            DadosComuns.Escola.LogotipoMinisterioTrabalho = _LogotiposRelatoriosProfissional.Logotipo_MT
        Catch ex As Exception
            _LogotiposDanificados.Add(" » Logotipo MT")
        End Try
        Try
            DadosComuns.Escola.LogotipoImagemRodape = _LogotiposRelatoriosProfissional.Logotipo_FSE
        Catch ex As Exception
            _LogotiposDanificados.Add(" » Logotipo FSE")
        End Try

        ' These share the ME and MT labels with the earlier assignments, hence the Contains
        ' checks. The list ends with at most four distinct entries: Escola, ME, MT and FSE.
        Try
            DadosComuns.Escola.LogotipoSoMinisterioEducacao = If(v_MostrarApenasLogosME_MT, Nothing, _LogotiposRelatoriosProfissional.Logotipo_ME)
        Catch ex As Exception
            If Not _LogotiposDanificados.Contains(" » Logotipo ME") Then _LogotiposDanificados.Add(" » Logotipo ME")
        End Try

        Try
            DadosComuns.Escola.LogotipoSoMinisterioTrabalho = If(v_MostrarApenasLogosME_MT, Nothing, _LogotiposRelatoriosProfissional.Logotipo_MT)
        Catch ex As Exception
            If Not _LogotiposDanificados.Contains(" » Logotipo MT") Then _LogotiposDanificados.Add(" » Logotipo MT")
        End Try
    End Sub

End Class
