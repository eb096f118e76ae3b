' Prints a student's evaluation record. It loads the student's enrolment records and splits them
' into groups of up to four. Each group becomes one report page, where up to four year columns
' show the MFD, EXA and MF grades for each discipline, along with flags marking negative grades.
' The student's identity data and the school's data are repeated on every page. Pages are added in
' group order with AddPage and then sent out together by Publish. The wait cursor is shown during
' the work and restored on both exit paths.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALMISI
Imports InovarDal.DALIDENT
Imports Relatorios.Alunos
Imports Relatorios.Alunos.AN26A_2021
Imports InovarMais.Core.Extensions
Imports InovarServices
Imports InovarServices.GLOBAL_
Imports InovarServices.EnsinoBasico


Public Class AO_26A_2021
    Inherits AO_26A_Base
    Protected Overloads Overrides Sub ImprimeMapa(pkAluno As Int32)

        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor
        ' If there are no records, the user gets a warning, the cursor is reset and the method
        ' returns before anything is loaded or published, so no empty report is produced.
        Dim Reports = GetMatriculasParaRegisto(pkAluno)
        If Not Reports.Any Then
            MyMsg.W("Não existem dados para imprimir.")
            Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
            Return
        End If

        ' dados do aluno
        Dim idaluno As DALIDENT.IdentAluno = New DALIDENT.IdentAluno(pkAluno)

        ' dados da escola da app
        Dim esc As DALIDENT.Escola = New DALIDENT.Escola(ApplicationHelper.GetFromApplication.Escola.ID)


        ' The slot code below reads only rp(0) to rp(3), so the chunk size of 4 must match those
        ' four columns. An entry beyond the fourth in a group would never be printed.
        Dim rps = New InovarServices.GLOBAL_.UtilService().GetSplittedList(Of RegistoAO26A)(Reports, 4)

        Dim dto As New DTOReport


        'CREATE THE PAGES LIST
        For Each rp In rps
            'get all disciplines from a0
            Dim disc = rp.SelectMany(Function(x) x.Avaliacoes).Select(Function(f) f.Disciplina).Distinct()
            '########################################
            Dim listAaval As New List(Of Formula.Avaliacao)
            ' The discipline list is the union over every entry in the group. A discipline that is
            ' missing in some years still gets a row, and the missing columns keep the Avaliacao
            ' defaults.
            For Each d In disc
                Dim av As New Formula.Avaliacao
                av.Disciplina = d
                ' Slot n is filled from rp(n-1). Each grade's negative flag is judged with that
                ' entry's own idAno, so entries for different years in one group are each checked
                ' against their own year.
                If rp.Count >= 1 Then
                    Dim a0 = rp(0).Avaliacoes.Find(Function(x) x.Disciplina = d)
                    If a0 IsNot Nothing Then
                        av.MFD1 = a0.MFD
                        av.MFD1Negativa = GetENegativa(a0.MFD, rp(0).idAno)
                        av.EXA1 = a0.EXA
                        av.EXA1Negativa = GetENegativa(a0.EXA, rp(0).idAno)
                        av.MF1 = a0.MF
                        av.MF1Negativa = GetENegativa(a0.MF, rp(0).idAno)
                    End If
                End If


                ' Same as slot 1, but for the second entry in the group.
                If rp.Count >= 2 Then
                    Dim a0 = rp(1).Avaliacoes.Find(Function(x) x.Disciplina = d)
                    If a0 IsNot Nothing Then
                        av.MFD2 = a0.MFD
                        av.MFD2Negativa = GetENegativa(a0.MFD, rp(1).idAno)
                        av.EXA2 = a0.EXA
                        av.EXA2Negativa = GetENegativa(a0.EXA, rp(1).idAno)
                        av.MF2 = a0.MF
                        av.MF2Negativa = GetENegativa(a0.MF, rp(1).idAno)
                    End If
                End If

                ' Same mapping for the third entry in the group.
                If rp.Count >= 3 Then
                    Dim a0 = rp(2).Avaliacoes.Find(Function(x) x.Disciplina = d)
                    If a0 IsNot Nothing Then
                        av.MFD3 = a0.MFD
                        av.MFD3Negativa = GetENegativa(a0.MFD, rp(2).idAno)
                        av.EXA3 = a0.EXA
                        av.EXA3Negativa = GetENegativa(a0.EXA, rp(2).idAno)
                        av.MF3 = a0.MF
                        av.MF3Negativa = GetENegativa(a0.MF, rp(2).idAno)
                    End If
                End If

                ' Same mapping for the fourth entry, the last column a page can hold.
                If rp.Count >= 4 Then
                    Dim a0 = rp(3).Avaliacoes.Find(Function(x) x.Disciplina = d)
                    If a0 IsNot Nothing Then
                        av.MFD4 = a0.MFD
                        av.MFD4Negativa = GetENegativa(a0.MFD, rp(3).idAno)
                        av.EXA4 = a0.EXA
                        av.EXA4Negativa = GetENegativa(a0.EXA, rp(3).idAno)
                        av.MF4 = a0.MF
                        av.MF4Negativa = GetENegativa(a0.MF, rp(3).idAno)
                    End If
                End If

                '########################################
                listAaval.Add(av)
            Next

            '########################################

            Dim form = New Formula With {.Avaliacoes = listAaval}
            ' The place names are loaded by key from the student's own record, one lookup per
            ' field, and this is repeated for every page.
            form.Comuna = New Ao_Comuna(idaluno.Fk_Comuna).Designacao
            ' The issue date and DME are left blank here.
            form.DataEmissao = ""
            form.DataNascimento = idaluno.Nascimento.To_ddmmyyyy_ZeroPadded
            form.DME = ""
            ' The same photo is loaded and converted again for every page.
            form.FotografiaAluno = New ImpressoesService().DaFotoAluno(pkAluno).ToImage
            ' Registo de Avaliação de Conclusão
            form.IDRelatorio = ButtonText
            ' The legend explains the column abbreviations and is identical on every page.
            form.Legenda = String.Format("{0}; {1}; {2}; {3}", "MFD - Média Final da Disciplina",
                                         "EXA - Classificação do Exame",
                                         "MF - Média Final",
                                         "EXAR - Classificação do Exame de Recurso")

            form.LocalEmissao = ApplicationHelper.GetFromApplication.Escola.LocalidadeImpressao
            ' The two address parts are joined with a space, so an empty second part leaves a
            ' trailing space.
            form.Morada = idaluno.Residencia & " " & idaluno.Residencia2
            form.Municipio = New Ao_Municipio(idaluno.Fk_Municipio).Designacao
            form.Naturalidade = New Nacionalidade_Misi(idaluno.Id_NaturalidadePais).Nacionalidade
            form.NomeAluno = idaluno.Nome
            form.NomeEscola = ApplicationHelper.GetFromApplication.Escola.NomeImpressao
            form.NomeMae = idaluno.Mae
            form.NomePai = idaluno.Pai
            form.NumDocID = idaluno.OutroDocIdent
            form.NumProcesso = CStr(idaluno.NumeroProcesso)
            form.Provincia = New Ao_Provincium(idaluno.Fk_Provincia).Designacao
            form.ProvinciaMorada = New Ao_Provincium(idaluno.Fk_ProvinciaResidencia).Designacao
            ' The school's province comes from the Escola loaded with the application's school ID,
            ' not from the student.
            form.ProvinciaEscola = New Ao_Provincium(esc.Fk_Provincia).Designacao
            form.Telefones = idaluno.TELEFONE1
            form.TipoDocID = New Z_TipoIdentificacao(idaluno.Id_TipoDocIdent).Designacao


            'Set the values for the report - ANO exactly un order!!
            Dim situacoes As New List(Of String)
            Dim ComExame As String = ""

            ' Year slots follow the same index order as the grade slots, so column n on the page
            ' describes the same entry as grade column n.
            If rp.Count >= 1 Then
                form.AnoLectivo1 = rp(0).AnoLetivo
                form.AnoCurricular1 = rp(0).Classe
                ' A non-empty Averbamento (annotation) takes the place of the plain Situacao for
                ' that year.
                form.Situacao1 = If(rp(0).Averbamento <> "", rp(0).Averbamento, rp(0).Situacao)
                form.Turma1 = rp(0).Turma
                form.NumeroTurma1 = rp(0).Numero
                ' ComExame is overwritten by each later slot, so the last entry in the group
                ' decides it. For example, flags True, False, True for three entries give "MFD",
                ' taken from the third.
                ComExame = If(rp(0).ComExame, "MFD", "MF")

            End If
            If rp.Count >= 2 Then
                form.AnoLectivo2 = rp(1).AnoLetivo
                form.AnoCurricular2 = rp(1).Classe
                form.Situacao2 = If(rp(1).Averbamento <> "", rp(1).Averbamento, rp(1).Situacao)
                form.Turma2 = rp(1).Turma
                form.NumeroTurma2 = rp(1).Numero
                ComExame = If(rp(1).ComExame, "MFD", "MF")
            End If
            If rp.Count >= 3 Then
                form.AnoLectivo3 = rp(2).AnoLetivo
                form.AnoCurricular3 = rp(2).Classe
                form.Situacao3 = If(rp(2).Averbamento <> "", rp(2).Averbamento, rp(2).Situacao)
                form.Turma3 = rp(2).Turma
                form.NumeroTurma3 = rp(2).Numero
                ComExame = If(rp(2).ComExame, "MFD", "MF")
            End If
            If rp.Count >= 4 Then
                form.AnoLectivo4 = rp(3).AnoLetivo
                form.AnoCurricular4 = rp(3).Classe
                form.Situacao4 = If(rp(3).Averbamento <> "", rp(3).Averbamento, rp(3).Situacao)
                form.Turma4 = rp(3).Turma
                form.NumeroTurma4 = rp(3).Numero
                ComExame = If(rp(3).ComExame, "MFD", "MF")
            End If

            'Add specific message for disciplines with situation
            situacoes.RemoveAll(Function(x) x = "")
            If (situacoes.Any) Then form.Legenda &= ", " & String.Join(", ", situacoes)

            '########################################
            'build the report the prepare the next one
            Dim r = New Relatorios.Alunos.AN26A_2021.Relatorio(ComExame)
            ' The report is built with the group's MFD/MF choice, then filled from the form before
            ' it is added.
            r.SetToReport(form)

            ' Pages are appended in the same order as the groups.
            AddPage(r)

        Next
        ' end file
        Publish(_send)
        ' The cursor is restored only after publishing, so it stays busy until the whole report
        ' has been sent.
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
    End Sub
End Class
