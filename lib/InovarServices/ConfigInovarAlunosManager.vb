Namespace InovarServices

    ''' <summary>
    ''' The switches that set one school (by NIF) apart from the others: each is on when table
    ''' configinovaralunos holds a row with the school's NIF and the switch's name (from the year in
    ''' anoinicial on, where that matters).
    ''' </summary>
    Partial Public Class ConfigInovarAlunosManager

        ''' <summary>
        ''' Holds each switch the school has, mapped to its anoinicial or Nothing when that column
        ''' is null. The keys compare without regard to case, so a row keyed "usadiretor" turns on
        ''' UsaDiretor. Having the key at all is what turns a switch on; the value only counts for
        ''' switches bound to a year.
        ''' </summary>
        Private ReadOnly _switches As New Dictionary(Of String, Integer?)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>
        ''' Reads every row for the NIF once, here; no later check goes back to the database, so
        ''' rows added afterwards are seen only by a new instance. A Nothing nif is sent as an empty
        ''' string rather than as null.
        ''' </summary>
        Public Sub New(nif As String)
            Dim dt = Db.Q("SELECT chave, anoinicial FROM configinovaralunos WHERE nif = @n", "n", If(nif, ""))
            For Each r As DataRow In dt.Rows
                ' Assigning through the indexer rather than Add means a key repeated across rows,
                ' or differing only in case, throws nothing. The last row read wins, and the query
                ' sets no order, so which anoinicial is kept is then not fixed.
                _switches(CStr(r("chave"))) = If(IsDBNull(r("anoinicial")), CType(Nothing, Integer?), CInt(r("anoinicial")))
            Next
        End Sub

        ''' <summary>
        ''' True as soon as a row exists for the name, whatever its anoinicial. The year is ignored
        ''' here, and only UsaMX_CEF_Manual reads it.
        ''' </summary>
        Private Function Tem(chave As String) As Boolean
            Return _switches.ContainsKey(chave)
        End Function

        ''' <summary>Punctuality summaries are allowed when the school has the switch and the user's profile allows them.</summary>
        Public Function PontualidadeSumarioPermitida(okperfil As Boolean) As Boolean
            ' The switch and the profile must both hold: with the row present and okperfil False,
            ' the result is False.
            Return Tem("PontualidadeSumarioPermitida") AndAlso okperfil
        End Function

        ''' <summary>Only an administrator of a school with the switch deletes the summaries that are not punctuality ones.</summary>
        Public Function ApagarSumariosNaoPontualidade(eAdministrador As Boolean) As Boolean
            ' Having the row is not enough on its own: a school with the switch still gets False
            ' for a user who is not an administrator.
            Return Tem("ApagarSumariosNaoPontualidade") AndAlso eAdministrador
        End Function

        ''' <summary>Absences are synchronised with SIGE where the school has the switch, and always for the program's support users.</summary>
        Public Function SincronizacaoFaltasSige(eInovar As Boolean) As Boolean
            ' Unlike the other user-dependent checks, this one uses OrElse: eInovar True gives
            ' True even when the school has no row, and the row alone also gives True.
            Return Tem("SincronizacaoFaltasSige") OrElse eInovar
        End Function

        ''' <summary>The class characterisation is seen, where the school has the switch, by administrators, the class's director and support users.</summary>
        Public Function VeCarecterizacao(idTurma As Integer, eAdministrador As Boolean, eDirectorTurma As Boolean, eInovar As Boolean) As Boolean
            ' idTurma is not read. Whether the user directs this class comes only from the
            ' eDirectorTurma the caller passes, so the caller must work it out for the same class.
            Return Tem("VeCarecterizacao") AndAlso (eAdministrador OrElse eDirectorTurma OrElse eInovar)
        End Function

        ''' <summary>The CEF curricular matrices are kept by hand from the switch's first year on.</summary>
        Public Function UsaMX_CEF_Manual(anoLectivo As Integer) As Boolean
            ' Starts as Nothing; TryGetValue overwrites it with the stored anoinicial when the key
            ' exists.
            Dim desde As Integer? = Nothing
            ' With anoinicial 2020, school year 2019 gives False and 2020 or later gives True. A
            ' null anoinicial gives True for every year, and no row gives False.
            Return _switches.TryGetValue("UsaMX_CEF_Manual", desde) AndAlso (Not desde.HasValue OrElse anoLectivo >= desde.Value)
        End Function

        ''' <summary>
        ''' From here on, each check is just whether a row exists whose key equals the string given
        ''' to Tem, ignoring case. No year and no user condition applies.
        ''' </summary>
        Public Function AERalreVia() As Boolean
            Return Tem("AERalreVia")
        End Function

        Public Function AgrupEscolasDrEvraZo() As Boolean
            Return Tem("AgrupEscolasDrEvraZo")
        End Function

        Public Function AgrupEscolasPrado() As Boolean
            Return Tem("AgrupEscolasPrado")
        End Function

        Public Function AgrupEscolasTemplarios() As Boolean
            Return Tem("AgrupEscolasTemplarios")
        End Function

        Public Function AgrupamentoEscolasAver_o_Mar() As Boolean
            Return Tem("AgrupamentoEscolasAver_o_Mar")
        End Function

        Public Function AgrupamentoEscolasCalraRio() As Boolean
            Return Tem("AgrupamentoEscolasCalraRio")
        End Function

        Public Function AgrupamentoEscolasIxnezoFreire() As Boolean
            Return Tem("AgrupamentoEscolasIxnezoFreire")
        End Function

        Public Function AgrupamentoEscolasPacoDeArcos() As Boolean
            Return Tem("AgrupamentoEscolasPacoDeArcos")
        End Function

        Public Function AngraDoHeroismo() As Boolean
            Return Tem("AngraDoHeroismo")
        End Function

        Public Function AssociacaoBRIVIZO() As Boolean
            Return Tem("AssociacaoBRIVIZO")
        End Function

        Public Function Cargos_AdicionarAlunosSemMatricula() As Boolean
            Return Tem("Cargos_AdicionarAlunosSemMatricula")
        End Function

        Public Function CarregaApenasAlgunsCursosSecundario() As Boolean
            Return Tem("CarregaApenasAlgunsCursosSecundario")
        End Function

        ''' <summary>
        ''' The key strings are matched as they stand, so a row whose chave is spelt differently
        ''' turns nothing on, and Tem reports it as off without failing.
        ''' </summary>
        Public Function ColegioAmorDeus() As Boolean
            Return Tem("ColegioAmorDeus")
        End Function

        Public Function ColegioClaret() As Boolean
            Return Tem("ColegioClaret")
        End Function

        Public Function ColegioDrarafen() As Boolean
            Return Tem("ColegioDrarafen")
        End Function

        Public Function ColegioEvbeNo() As Boolean
            Return Tem("ColegioEvbeNo")
        End Function

        Public Function ColegioFenneLio() As Boolean
            Return Tem("ColegioFenneLio")
        End Function

        Public Function ColegioGaia() As Boolean
            Return Tem("ColegioGaia")
        End Function

        Public Function ColegioGalnozoAngola() As Boolean
            Return Tem("ColegioGalnozoAngola")
        End Function

        Public Function ColegioGalnozoKids() As Boolean
            Return Tem("ColegioGalnozoKids")
        End Function

        Public Function ColegioModerno() As Boolean
            Return Tem("ColegioModerno")
        End Function

        Public Function ColegioRalvoVan() As Boolean
            Return Tem("ColegioRalvoVan")
        End Function

        Public Function ColegioSELRIDOR() As Boolean
            Return Tem("ColegioSELRIDOR")
        End Function

        Public Function ColegioWelvoTix() As Boolean
            Return Tem("ColegioWelvoTix")
        End Function

        ''' <summary>
        ''' The digits are part of the key text only: this switch is not limited by year, and an
        ''' anoinicial on its row is ignored, unlike in UsaMX_CEF_Manual.
        ''' </summary>
        Public Function Cursos9128_2024() As Boolean
            Return Tem("Cursos9128_2024")
        End Function

        Public Function CymeRix() As Boolean
            Return Tem("CymeRix")
        End Function

        Public Function DTApenasJustificaFaltasDaTurma() As Boolean
            Return Tem("DTApenasJustificaFaltasDaTurma")
        End Function

        Public Function DTPodeEditarSinteses() As Boolean
            Return Tem("DTPodeEditarSinteses")
        End Function

        ''' <summary>
        ''' Independent of DTPodeEditarSinteses: each has its own row, so having one row does not
        ''' turn the other on.
        ''' </summary>
        Public Function DTPodeEditarSintesesDocentes() As Boolean
            Return Tem("DTPodeEditarSintesesDocentes")
        End Function

        Public Function DTeditaAcoesDisciplinaresTurma() As Boolean
            Return Tem("DTeditaAcoesDisciplinaresTurma")
        End Function

        Public Function EB056ComECTPAF() As Boolean
            Return Tem("EB056ComECTPAF")
        End Function

        Public Function ESCamoes() As Boolean
            Return Tem("ESCamoes")
        End Function

        Public Function ElreDex() As Boolean
            Return Tem("ElreDex")
        End Function

        Public Function Elrinia() As Boolean
            Return Tem("Elrinia")
        End Function

        Public Function EscolaContextoEmpresarial() As Boolean
            Return Tem("EscolaContextoEmpresarial")
        End Function

        Public Function EscolaN1Gondomar() As Boolean
            Return Tem("EscolaN1Gondomar")
        End Function

        Public Function EscolaPortuguesaLuanda() As Boolean
            Return Tem("EscolaPortuguesaLuanda")
        End Function

        Public Function EscolaProfissionalMoita() As Boolean
            Return Tem("EscolaProfissionalMoita")
        End Function

        Public Function EscolaProfissionalSico() As Boolean
            Return Tem("EscolaProfissionalSico")
        End Function

        Public Function EscolaProfissionalValongo() As Boolean
            Return Tem("EscolaProfissionalValongo")
        End Function

        Public Function EscolaSecundariaEvteRo() As Boolean
            Return Tem("EscolaSecundariaEvteRo")
        End Function

        Public Function EscolaSecundariaVilaVerde() As Boolean
            Return Tem("EscolaSecundariaVilaVerde")
        End Function

        Public Function ExportacaoSIGE_BotaoFiliacao() As Boolean
            Return Tem("ExportacaoSIGE_BotaoFiliacao")
        End Function

        Public Function ExtSantaMargarida() As Boolean
            Return Tem("ExtSantaMargarida")
        End Function

        Public Function FendaToAngola() As Boolean
            Return Tem("FendaToAngola")
        End Function

        ''' <summary>
        ''' Like every flag here, a row turns it on. For this and the next two Ignora flags, "on" is
        ''' the state the method's name describes, and no row gives False.
        ''' </summary>
        Public Function IgnoraValidacaoCodigoPostal() As Boolean
            Return Tem("IgnoraValidacaoCodigoPostal")
        End Function

        Public Function IgnoraValidacaoDocIDent() As Boolean
            Return Tem("IgnoraValidacaoDocIDent")
        End Function

        Public Function IgnoraValidacaoNIF() As Boolean
            Return Tem("IgnoraValidacaoNIF")
        End Function

        Public Function InstitutoMultimedia() As Boolean
            Return Tem("InstitutoMultimedia")
        End Function

        Public Function IsMELVAREN() As Boolean
            Return Tem("IsMELVAREN")
        End Function

        ''' <summary>
        ''' Separate from PontualidadeSumarioPermitida and not gated by the user's profile: the row
        ''' alone decides.
        ''' </summary>
        Public Function MarcarSumarioExistenteComoPontualidade() As Boolean
            Return Tem("MarcarSumarioExistenteComoPontualidade")
        End Function

        Public Function Meltevia() As Boolean
            Return Tem("Meltevia")
        End Function

        Public Function MostraApelido() As Boolean
            Return Tem("MostraApelido")
        End Function

        Public Function Mozambique() As Boolean
            Return Tem("Mozambique")
        End Function

        Public Function Municipio_CasteloBranco() As Boolean
            Return Tem("Municipio_CasteloBranco")
        End Function

        Public Function ObraLorAngola() As Boolean
            Return Tem("ObraLorAngola")
        End Function

        Public Function PodeEditarNumeroProcessoNovoAluno() As Boolean
            Return Tem("PodeEditarNumeroProcessoNovoAluno")
        End Function

        ''' <summary>
        ''' The two SMS switches are read from separate rows and do not exclude each other, so both
        ''' can be True at once.
        ''' </summary>
        Public Function SMSEnvioApenasPorSupervisor() As Boolean
            Return Tem("SMSEnvioApenasPorSupervisor")
        End Function

        Public Function SMSEnvioAutomaticoFaltasPeloSumario() As Boolean
            Return Tem("SMSEnvioAutomaticoFaltasPeloSumario")
        End Function

        Public Function SecundariaAmarante() As Boolean
            Return Tem("SecundariaAmarante")
        End Function

        Public Function SolviRio() As Boolean
            Return Tem("SolviRio")
        End Function

        ''' <summary>
        ''' Not tied to SubSistema.TemProfissional: the row answers True even where the professional
        ''' part is not installed.
        ''' </summary>
        Public Function SumariosProfissionalAoDomingo() As Boolean
            Return Tem("SumariosProfissionalAoDomingo")
        End Function

        Public Function TellaLix() As Boolean
            Return Tem("TellaLix")
        End Function

        Public Function TimorLeste() As Boolean
            Return Tem("TimorLeste")
        End Function

        Public Function UsaAtividadesExtra() As Boolean
            Return Tem("UsaAtividadesExtra")
        End Function

        Public Function UsaCandidaturas() As Boolean
            Return Tem("UsaCandidaturas")
        End Function

        ''' <summary>
        ''' A separate key from UsaCandidaturas: a school with only the V2 row gets False from
        ''' UsaCandidaturas.
        ''' </summary>
        Public Function UsaCandidaturasV2() As Boolean
            Return Tem("UsaCandidaturasV2")
        End Function

        Public Function UsaDiretor() As Boolean
            Return Tem("UsaDiretor")
        End Function

        ''' <summary>
        ''' Also independent of any other SIGE switch here, such as SincronizacaoFaltasSige or
        ''' ExportacaoSIGE_BotaoFiliacao.
        ''' </summary>
        Public Function UsaExportacaoHorariosSIGE_V2() As Boolean
            Return Tem("UsaExportacaoHorariosSIGE_V2")
        End Function

        Public Function UsaGestaoRecursos() As Boolean
            Return Tem("UsaGestaoRecursos")
        End Function

        Public Function UsaHorarioBlazor() As Boolean
            Return Tem("UsaHorarioBlazor")
        End Function

        Public Function UsaSintesesParametros() As Boolean
            Return Tem("UsaSintesesParametros")
        End Function

        Public Function UsaTiposDocumentoExtraAngola() As Boolean
            Return Tem("UsaTiposDocumentoExtraAngola")
        End Function

        Public Function Zenvolia() As Boolean
            Return Tem("Zenvolia")
        End Function
        ''' <summary>
        ''' Adding a switch needs only a method like these and a row in configinovaralunos whose
        ''' chave is the same text. The constructor loads every key for the NIF, known or not.
        ''' </summary>
        Public Function EscolaProfissionalIxtalor() As Boolean
            Return Tem("EscolaProfissionalIxtalor")
        End Function

        Public Function EvlaLor() As Boolean
            Return Tem("EvlaLor")
        End Function

        Public Function IsIPTL() As Boolean
            ' As with every switch here, the answer is a lookup in the dictionary filled by the
            ' constructor, so repeated calls cost no query.
            Return Tem("IsIPTL")
        End Function

    End Class

End Namespace
