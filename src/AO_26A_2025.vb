' Builds one student's academic record report, with one page for each group of up to four
' enrolments, and sends it. ImprimeMapa gets the enrolments from GetMatriculasParaRegisto and
' splits them into groups of four. For each group it merges the yearly grades into one row per
' subject and fills in the student's and school's identity data. It then adds the group as a page.
' The pages are collected with AddPage and sent with a single Publish call after the loop, and the
' wait cursor is reset on both the empty path and the normal path.
Imports i9.Services.Reports
Imports InovarServices
Imports InovarDal
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Ports
Imports Relatorios.Common
Imports ManuaisEscolares

Public Class AO_26A_2025
	Inherits AO_26A_Base

	''' <summary>
	''' Sets the wait cursor first, so every exit path below must reset it to Default.
	''' </summary>
	Protected Overrides Sub ImprimeMapa(pkAluno As Integer)

		Me.Cursor = Cursors.WaitCursor

		Dim listaMatriculas = GetMatriculasParaRegisto(pkAluno)
		' With no enrolments it shows a warning and returns before any report object is created,
		' so nothing is published.
		If Not listaMatriculas.Any Then
			MyMsg.W("Não existem dados para imprimir.")
			Me.Cursor = Cursors.Default
			Return
		End If

		Dim ident As DALIDENT.IdentAluno = New DALIDENT.IdentAluno(pkAluno)
		Dim Escola = New DALIDENT.Escola(ApplicationHelper.GetFromApplication.Escola.ID)

		' The chunk size of 4 matches the four year slots (suffixes 1 to 4) filled below. A chunk
		' with fewer enrolments leaves the higher slots unset, so six enrolments would give one
		' full page and one page with only slots 1 and 2.
		Dim listas As List(Of List(Of RegistoAO26A)) = New InovarServices.GLOBAL_.UtilService().GetSplittedList(listaMatriculas, 4)

		Dim report As New DTOReport


		For Each lista In listas

			' Takes the union of subjects over every enrolment in the chunk, so a subject taken in
			' only one year still gets a row, with blank cells for the other years.
			Dim allDisciplinas = lista.SelectMany(Function(x) x.Avaliacoes).Select(Function(f) f.Disciplina).Distinct

			Dim listaAvaliacoes As List(Of Relatorios.Alunos.AN26A_2025.Formula.Avaliacao) = New List(Of Relatorios.Alunos.AN26A_2025.Formula.Avaliacao)

			For Each disciplina In allDisciplinas

				Dim avaliacao = New Relatorios.Alunos.AN26A_2025.Formula.Avaliacao()
				avaliacao.Disciplina = disciplina

				' Slot n reads the nth enrolment of the chunk. Find returns Nothing when that year
				' has no grade for the subject, and the slot's six fields then stay at their
				' defaults. Each negative flag is judged against that enrolment's idAno, because
				' GetENegativa takes the year as well as the grade.
				If lista.Count >= 1 Then
					Dim avaliacaoAno = lista(0).Avaliacoes.Find(Function(x) x.Disciplina = disciplina)
					If avaliacaoAno IsNot Nothing Then
						avaliacao.MFD1 = avaliacaoAno.MFD
						avaliacao.MFD1Negativa = GetENegativa(avaliacaoAno.MFD, lista(0).idAno)
						avaliacao.EXA1 = avaliacaoAno.EXA
						avaliacao.EXA1Negativa = GetENegativa(avaliacaoAno.EXA, lista(0).idAno)
						avaliacao.MF1 = avaliacaoAno.MF
						avaliacao.MF1Negativa = GetENegativa(avaliacaoAno.MF, lista(0).idAno)
					End If
				End If

				If lista.Count >= 2 Then
					Dim avaliacaoAno = lista(1).Avaliacoes.Find(Function(x) x.Disciplina = disciplina)
					If avaliacaoAno IsNot Nothing Then
						avaliacao.MFD2 = avaliacaoAno.MFD
						avaliacao.MFD2Negativa = GetENegativa(avaliacaoAno.MFD, lista(1).idAno)
						avaliacao.EXA2 = avaliacaoAno.EXA
						avaliacao.EXA2Negativa = GetENegativa(avaliacaoAno.EXA, lista(1).idAno)
						avaliacao.MF2 = avaliacaoAno.MF
						avaliacao.MF2Negativa = GetENegativa(avaliacaoAno.MF, lista(1).idAno)
					End If
				End If

				If lista.Count >= 3 Then
					Dim avaliacaoAno = lista(2).Avaliacoes.Find(Function(x) x.Disciplina = disciplina)
					If avaliacaoAno IsNot Nothing Then
						avaliacao.MFD3 = avaliacaoAno.MFD
						avaliacao.MFD3Negativa = GetENegativa(avaliacaoAno.MFD, lista(2).idAno)
						avaliacao.EXA3 = avaliacaoAno.EXA
						avaliacao.EXA3Negativa = GetENegativa(avaliacaoAno.EXA, lista(2).idAno)
						avaliacao.MF3 = avaliacaoAno.MF
						avaliacao.MF3Negativa = GetENegativa(avaliacaoAno.MF, lista(2).idAno)
					End If
				End If

				If lista.Count >= 4 Then
					Dim avaliacaoAno = lista(3).Avaliacoes.Find(Function(x) x.Disciplina = disciplina)
					If avaliacaoAno IsNot Nothing Then
						avaliacao.MFD4 = avaliacaoAno.MFD
						avaliacao.MFD4Negativa = GetENegativa(avaliacaoAno.MFD, lista(3).idAno)
						avaliacao.EXA4 = avaliacaoAno.EXA
						avaliacao.EXA4Negativa = GetENegativa(avaliacaoAno.EXA, lista(3).idAno)
						avaliacao.MF4 = avaliacaoAno.MF
						avaliacao.MF4Negativa = GetENegativa(avaliacaoAno.MF, lista(3).idAno)
					End If
				End If

				listaAvaliacoes.Add(avaliacao)
			Next

			Dim dataSource As New Relatorios.Alunos.AN26A_2025.Formula()
			dataSource.Avaliacoes = listaAvaliacoes
			dataSource.Comuna = New DALMISI.Ao_Comuna(ident.Fk_Comuna).Designacao
			' The issue date and DME are printed blank.
			dataSource.DataEmissao = ""
			dataSource.DataNascimento = Dates.To_ddmmyyyy_ZeroPadded(ident.Nascimento)
			dataSource.DME = ""
			dataSource.FotografiaAluno = New InovarServices.EnsinoBasico.ImpressoesService().DaFotoAluno(pkAluno).ToImage()
			dataSource.IDRelatorio = ButtonText
			' This is the base legend; any non-blank observations are appended to it after the
			' year slots are filled.
			dataSource.Legenda = $"MFD - Média Final da Disciplina; EXA - Classificação do Exame; MF - Média Final; EXAR - Classificação do Exame de Recurso"
			dataSource.LocalEmissao = ApplicationHelper.GetFromApplication().Escola.LocalidadeImpressao
			dataSource.Morada = $"{ident.Residencia} {ident.Residencia2}"
			dataSource.Municipio = New DALMISI.Ao_Municipio(ident.Fk_Municipio).Designacao
			dataSource.Naturalidade = New DALMISI.Nacionalidade_Misi(ident.Id_NaturalidadePais).Nacionalidade
			dataSource.NomeAluno = ident.Nome
			dataSource.NomeEscola = ApplicationHelper.GetFromApplication().Escola.NomeImpressao
			dataSource.NomeMae = ident.Mae
			dataSource.NomePai = ident.Pai
			dataSource.NumDocID = ident.OutroDocIdent
			dataSource.NumProcesso = ident.NumeroProcesso
			dataSource.Provincia = New DALMISI.Ao_Provincium(ident.Fk_Provincia).Designacao
			dataSource.ProvinciaMorada = New DALMISI.Ao_Provincium(ident.Fk_ProvinciaResidencia).Designacao
			dataSource.ProvinciaEscola = New DALMISI.Ao_Provincium(Escola.Fk_Provincia).Designacao
			dataSource.Telefones = ident.TELEFONE1
			dataSource.TipoDocID = New DALENSINOBASICO.Z_TipoIdentificacao(ident.Id_TipoDocIdent).Designacao

			Dim listaObservacoes As List(Of String) = New List(Of String)
			' Each filled slot overwrites this value, so the last enrolment in the chunk decides
			' the layout. For example, in a three-enrolment chunk where lista(2).ComExame is True,
			' the value is "MFD" whatever the first two enrolments say.
			Dim tipoMFrelatorio = ""

			If lista.Count >= 1 Then
				dataSource.AnoLectivo1 = lista(0).AnoLetivo
				dataSource.AnoCurricular1 = lista(0).Classe
				' A non-empty Averbamento replaces the plain Situacao in that year's status cell.
				dataSource.Situacao1 = If(lista(0).Averbamento <> "", lista(0).Averbamento, lista(0).Situacao)
				dataSource.Turma1 = lista(0).Turma
				dataSource.NumeroTurma1 = lista(0).Numero
				tipoMFrelatorio = If(lista(0).ComExame, "MFD", "MF")
			End If

			If lista.Count >= 2 Then
				dataSource.AnoLectivo2 = lista(1).AnoLetivo
				dataSource.AnoCurricular2 = lista(1).Classe
				dataSource.Situacao2 = If(lista(1).Averbamento <> "", lista(1).Averbamento, lista(1).Situacao)
				dataSource.Turma2 = lista(1).Turma
				dataSource.NumeroTurma2 = lista(1).Numero
				tipoMFrelatorio = If(lista(1).ComExame, "MFD", "MF")
			End If

			If lista.Count >= 3 Then
				dataSource.AnoLectivo3 = lista(2).AnoLetivo
				dataSource.AnoCurricular3 = lista(2).Classe
				dataSource.Situacao3 = If(lista(2).Averbamento <> "", lista(2).Averbamento, lista(2).Situacao)
				dataSource.Turma3 = lista(2).Turma
				dataSource.NumeroTurma3 = lista(2).Numero
				tipoMFrelatorio = If(lista(2).ComExame, "MFD", "MF")
			End If

			If lista.Count >= 4 Then
				dataSource.AnoLectivo4 = lista(3).AnoLetivo
				dataSource.AnoCurricular4 = lista(3).Classe
				dataSource.Situacao4 = If(lista(3).Averbamento <> "", lista(3).Averbamento, lista(3).Situacao)
				dataSource.Turma4 = lista(3).Turma
				dataSource.NumeroTurma4 = lista(3).Numero
				tipoMFrelatorio = If(lista(3).ComExame, "MFD", "MF")
			End If

			' Blank entries are dropped so the legend never ends with an empty ", " item.
			listaObservacoes.RemoveAll(Function(x) x = "")
			If listaObservacoes.Any Then dataSource.Legenda &= $", {String.Join(", ", listaObservacoes)}"

			' The MF/MFD type chosen above is passed to the report constructor, so it is fixed for
			' the whole page.
			Dim reportAno = New Relatorios.Alunos.AN26A_2025.Relatorio(tipoMFrelatorio)

			reportAno.SetToReport(dataSource)
			' Pages are added in chunk order, which keeps the years in the order GetSplittedList
			' returned them.
			Me.AddPage(reportAno)

		Next

		' Publishing happens once, after every chunk has been added, using the _send setting
		' inherited from the base class.
		Me.Publish(_send)
		Me.Cursor = Cursors.Default

	End Sub

End Class
