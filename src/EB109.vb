' Prints a notice calling a "Reunião Conselho de Turma" for the meeting record held in
' ReportingHelper.PK_EquipaPedagogicaActa. The parameterless Print checks that a record is
' selected and opens the pre-print dialog. The dialog then calls the PrePrintDTO overload, which
' loads the meeting, its linked classes, its room and its other invited members. That overload
' joins the class and member names into one sentence, fills the report and publishes it in the
' chosen format into _pdf.
Imports InovarMais.Core.Extensions.Dates
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Shared
Imports InovarDal
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO
Imports InovarServices.EnsinoBasico

Public Class EB109
    Inherits ButtonTelerik
    Implements IAmReportButton

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), "EB109")
        ButtonToolTip = "Convocatória"

        SetActionToPrintClick(AddressOf Print)

    End Sub
    Private _send As Boolean = True
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), ButtonText)
        End Get
    End Property
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property
    Public ReadOnly Property NeededData As Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim l = New Generic.Dictionary(Of ReportDataNeeded, Boolean)
            Dim enumerator = [Enum].GetValues(GetType(ReportDataNeeded)).GetEnumerator
            While enumerator.MoveNext
                Dim item = enumerator.Current
                l(item) = False
            End While
            Return l
        End Get
    End Property
    Private Sub Print()
        ' Zero means no notice is selected. The overload reads the same value again when the
        ' dialog returns.
        If ReportingHelper.PK_EquipaPedagogicaActa = 0 Then
            MyMsg.W("Não seleccionou a convocatória.")
            Return
        End If
        ' Offers only the PDF/DOC format choice; the chosen format and extension reach the
        ' overload as opts.
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.PDF_DOC)
    End Sub
    Private Sub Print(opts As PrePrintDTO)
        Dim fk_actas = ReportingHelper.PK_EquipaPedagogicaActa
        Dim actas = New EquipaPedagogicaActa(fk_actas)



        ' Loads the class links of this meeting by filtering on the meeting id.
        Dim q As EquipaPedagogicaActasTurmaCollection = New EquipaPedagogicaActasTurmaCollection().
            Where(EquipaPedagogicaActasTurma.Columns.Fk_EquipaPedagogicaActas, fk_actas).
            Load()
        Dim turmas = q.Select(Function(x) x.Fk_Turma)
        Dim s = New Sala(actas.Fk_Sala)
        Dim lturmanames = New List(Of String)
        ' Each class name is looked up separately and kept in the order the links were returned.
        turmas.ForEach(Sub(x) lturmanames.Add(New TurmaService().DaNomeTurmaComAno(x, False)))
        Using dt = New ImpressoesService().ImprimeMapa109(fk_actas)
            Using r = New Relatorios.Alunos.EB109.Relatorio
                Dim ldirecao = New EquipaPedagogicaActasOutrosElementoCollection().
                            Where(EquipaPedagogicaActasOutrosElemento.Columns.Fk_EquipaPedagogicaActas, actas.Pk_EquipaPedagogicaActas).
                            Load.GetList
                ' Each other member becomes " o(a) " followed by its Disciplina, and duplicates
                ' are removed, so each distinct text appears once.
                Dim direccao = ldirecao.Select(Function(x) " o(a) " & x.Disciplina).Distinct.ToList
                ' With more than one item, the list is split into all-but-last and last so it can
                ' be joined as "A, B e C". With one item or none, the whole list is kept and the
                ' last part is empty. For example, ["A","B","C"] gives ["A","B"] and "C".
                Dim turmaNames = If(direccao.Count > 1,
                                    direccao.Take(direccao.Count - 1),
                                    direccao)
                Dim lastDirecaoName = If(direccao.Count > 1,
                                         direccao.Last,
                                         "")

                ' The class names are split the same way as the member texts above.
                Dim tNames = If(lturmanames.Count > 1,
                                lturmanames.Take(lturmanames.Count - 1),
                                lturmanames)
                Dim lastTurmaName = If(lturmanames.Count > 1,
                                       lturmanames.Last,
                                       "")
                Dim lista = dt.ToTypedList(Of Relatorios.Alunos.EB109.Formula.Dados)
                ' The Turma text joins the classes and then the members. For example, classes X,
                ' Y, Z and members A, B give "X, Y e Z,  o(a) A e  o(a) B"; a single class with no
                ' members gives just "X".
                Dim f As Relatorios.Alunos.EB109.Formula = New Relatorios.Alunos.EB109.Formula() With {
                    .CargoDireccao = ApplicationHelper.GetFromApplication().Escola.TipoOrgaoGestao,
                    .DataPorExtenso = Utils.ConstroiDataExtenso(Now, False),
                    .DataReuniao = actas.Data.To_ddmmyyyy_ZeroPadded,
                    .Freguesia = ApplicationHelper.GetFromApplication().Escola.LocalidadeImpressao,
                    .HorasReuniao = actas.Hora,
                    .IDRelatorio = NomeReduzidoRelatorio,
                    .Sala = s.Abreviatura,
                    .TipoConvocatoria = "Reunião Conselho de Turma",
                    .Turma = String.Format("{0}{1}{2}{3}",
                                           If(tNames.Any, String.Join(", ", tNames), ""),
                                           If(lastTurmaName <> "", String.Format(" e {0}", lastTurmaName), ""),
                                           If(turmaNames.Any, String.Format(", {0}", String.Join(", ", turmaNames)), ""),
                                           If(lastDirecaoName <> "", String.Format(" e {0}", lastDirecaoName), "")),
                    .ListaDados = lista
                }
                r.SetToReport(f)
                ' The format and extension come from the pre-print dialog, and _send decides how
                ' PublishWithFileName delivers the result.
                _pdf = PublishWithFileName(r, _send, opts.Formato, opts.Extensao, NomeReduzidoRelatorio)
            End Using
        End Using

    End Sub

End Class
