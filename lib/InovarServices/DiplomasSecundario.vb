Namespace InovarServices.DALDTOs.Diplomas

    ''' <summary>The data printed on a secondary-education diploma.</summary>
    Partial Public Class DTODiplomaSecundario
        ''' <summary>
        ''' The text fields start as "" rather than Nothing, so code reading a DTO that was only
        ''' partly filled gets empty text instead of a null reference.
        ''' </summary>
        Public Property Escola As String = ""
        Public Property FreguesiaEscola As String = ""
        Public Property ConcelhoEscola As String = ""
        Public Property Livro As String = ""
        Public Property Folha As String = ""
        ''' <summary>
        ''' Each nested part is created together with the DTO, so callers can set fields such as
        ''' Diplomado.Nome directly without creating the part first.
        ''' </summary>
        Public Property OrgaoDeGestao As New OrgaoDeGestao
        Public Property Diplomado As New Diplomado
        Public Property Curso As New Curso
        Public Property Emissao As New Emissao
    End Class

    ''' <summary>Who signs the diploma for the school's management.</summary>
    Partial Public Class OrgaoDeGestao
        Public Property Nome As String = ""
        Public Property Cargo As String = ""
    End Class

    ''' <summary>The student the diploma is given to.</summary>
    Partial Public Class Diplomado
        Public Property Nome As String = ""
        Public Property NumeroBI As String = ""
        Public Property DataEmissaoBI As String = ""
        Public Property LocalEmissaoBI As String = ""
        Public Property Pai As String = ""
        Public Property Mae As String = ""
        ''' <summary>
        ''' Unlike the other fields of the student, the birth date is a Date. When it is never set
        ''' it holds Date's default value (Date.MinValue), not an empty value.
        ''' </summary>
        Public Property DataNascimento As Date
        Public Property FreguesiaNaturalidade As String = ""
        Public Property ConcelhoNaturalidade As String = ""
    End Class

    ''' <summary>The course concluded: name, area, decree, average, year and the subjects of each component.</summary>
    Partial Public Class Curso
        Public Property Nome As String = ""
        Public Property Area As String = ""
        Public Property Decreto As String = ""
        ''' <summary>
        ''' The average and the year are kept as text, exactly as they are to be printed. No number
        ''' or date check is made here.
        ''' </summary>
        Public Property Media As String = ""
        Public Property AnoConclusao As String = ""
        ''' <summary>
        ''' The three lists start empty. The back of MOD0026 (Verso below) has row positions for 6
        ''' general, 8 specific and 12 technical subjects.
        ''' </summary>
        Public Property ComponenteGeral As New List(Of LinhaComponente)
        Public Property ComponenteEspecifica As New List(Of LinhaComponente)
        Public Property ComponenteTecnica As New List(Of LinhaComponente)

        ''' <summary>A subject of a component of the course and its grade.</summary>
        Partial Public Class LinhaComponente
            Public Property UnidadeCuricular As String = ""
            Public Property Nota As String = ""
        End Class
    End Class

    ''' <summary>Where and when the diploma is issued.</summary>
    Partial Public Class Emissao
        ''' <summary>
        ''' The issue date is held as three separate strings. Nothing here checks that together they
        ''' form a valid date.
        ''' </summary>
        Public Property Local As String = ""
        Public Property Dia As String = ""
        Public Property Mes As String = ""
        Public Property Ano As String = ""
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    ''' <summary>
    ''' Positions of the fields of the secondary diploma model 0026: the front (points, table
    ''' posicaoimpressao, model MOD0026) and the back (model MOD0026_VERSO: the X of the three columns
    ''' and the Y of each row of the components, from the x and y of their fields).
    ''' </summary>
    Partial Public Class DiplonaMOD0026

        Partial Public Class Frente
            ''' <summary>
            ''' All of these points are set by the constructor through PosicoesImpressao.Carrega,
            ''' using model "MOD0026".
            ''' </summary>
            Public Property PosicaoNomeEscola As Ponto2D
            Public Property PosicaoNomeAdministrativo As Ponto2D
            Public Property PosicaoCargoAdministrativo As Ponto2D
            Public Property PosicaoNomeDiplomado As Ponto2D
            Public Property PosicaoNumeroBIDiploma As Ponto2D
            Public Property PosicaoDataBIDiploma As Ponto2D
            Public Property PosicaoLocalBIDiploma As Ponto2D
            Public Property PosicaoAnoConclusaoDiplomado As Ponto2D
            Public Property PosicaoCursoDiplomaLinha1 As Ponto2D
            Public Property PosicaoCursoDiplomaLinha2 As Ponto2D
            Public Property PosicaoAreaDiploma As Ponto2D
            Public Property PosicaoMediaNumericaDiploma As Ponto2D
            Public Property PosicaoMediaTextoDiploma As Ponto2D
            Public Property PosicaoLivro As Ponto2D
            Public Property PosicaoFolha As Ponto2D
            Public Property PosicaoLocalidadeDiploma As Ponto2D
            Public Property PosicaoDiaDataDiploma As Ponto2D
            Public Property PosicaoMesDataDiploma As Ponto2D
            Public Property PosicaoAnoDataDiploma As Ponto2D
            Public Property PosicaoCargoCertificadorDiploma As Ponto2D
        End Class

        Partial Public Class Verso
            ''' <summary>
            ''' These are the X of the three columns of the back, read from the fields PosicaoXUm,
            ''' PosicaoXDois and PosicaoXTres of model MOD0026_VERSO.
            ''' </summary>
            Public Property PosicaoXUm As Single
            Public Property PosicaoXDois As Single
            Public Property PosicaoXTres As Single
            ''' <summary>
            ''' The constructor finds these properties by reflection, using names built as group
            ''' name plus row number. Renaming one makes GetProperty return Nothing, and the
            ''' SetValue call then throws.
            ''' </summary>
            Public Property ComponenteFormacaoGeral1 As Single
            Public Property ComponenteFormacaoGeral2 As Single
            Public Property ComponenteFormacaoGeral3 As Single
            Public Property ComponenteFormacaoGeral4 As Single
            Public Property ComponenteFormacaoGeral5 As Single
            Public Property ComponenteFormacaoGeral6 As Single
            Public Property ComponenteFormacaoEspecifica1 As Single
            Public Property ComponenteFormacaoEspecifica2 As Single
            Public Property ComponenteFormacaoEspecifica3 As Single
            Public Property ComponenteFormacaoEspecifica4 As Single
            Public Property ComponenteFormacaoEspecifica5 As Single
            Public Property ComponenteFormacaoEspecifica6 As Single
            Public Property ComponenteFormacaoEspecifica7 As Single
            Public Property ComponenteFormacaoEspecifica8 As Single
            Public Property ComponenteFormacaoTecnica1 As Single
            Public Property ComponenteFormacaoTecnica2 As Single
            Public Property ComponenteFormacaoTecnica3 As Single
            Public Property ComponenteFormacaoTecnica4 As Single
            Public Property ComponenteFormacaoTecnica5 As Single
            Public Property ComponenteFormacaoTecnica6 As Single
            Public Property ComponenteFormacaoTecnica7 As Single
            Public Property ComponenteFormacaoTecnica8 As Single
            Public Property ComponenteFormacaoTecnica9 As Single
            Public Property ComponenteFormacaoTecnica10 As Single
            Public Property ComponenteFormacaoTecnica11 As Single
            Public Property ComponenteFormacaoTecnica12 As Single
        End Class

        ''' <summary>
        ''' Both objects exist before the constructor body runs, so Carrega and the reflection calls
        ''' always write into instances that are not null.
        ''' </summary>
        Public Property Front As New Frente
        Public Property Back As New Verso

        ''' <summary>
        ''' Every new instance queries posicaoimpressao twice, once through Carrega and once
        ''' directly.
        ''' </summary>
        Public Sub New()
            PosicoesImpressao.Carrega(Front, "MOD0026")
            ' Keys are lower-cased, so campo is matched without regard to case. Two rows whose
            ' campo differs only in case make ToDictionary throw. A null x or y makes
            ' Convert.ToSingle throw.
            Dim pos = Db.Q("SELECT campo, x, y FROM posicaoimpressao WHERE modelo = @m", "m", "MOD0026_VERSO").Rows.Cast(Of DataRow)() _
                .ToDictionary(Function(r) Db.Str(r, "campo").ToLowerInvariant(), Function(r) New Ponto2D(Convert.ToSingle(r("x")), Convert.ToSingle(r("y"))))
            ' A missing column is placed at 60, 300 and 420 points; a missing row 16 points below the one before it.
            Dim colunas = {"PosicaoXUm", "PosicaoXDois", "PosicaoXTres"}
            ' Default X of each column when its field is missing. Index c pairs each value with
            ' the name at the same index in colunas.
            Dim xs = {60.0F, 300.0F, 420.0F}
            For c As Integer = 0 To 2
                Dim k = colunas(c).ToLowerInvariant()
                ' Only the X of the stored point is used for a column. Its Y is ignored.
                GetType(Verso).GetProperty(colunas(c)).SetValue(Back, If(pos.ContainsKey(k), pos(k).X, xs(c)))
            Next
            ' The running Y starts at 760 and moves down 16 points for each row. With no stored
            ' rows, Geral1 to Geral6 get 760 to 680, Especifica1 gets 648 and Tecnica12 gets 328.
            Dim y = 760.0F
            For Each grupo In {Tuple.Create("ComponenteFormacaoGeral", 6), Tuple.Create("ComponenteFormacaoEspecifica", 8), Tuple.Create("ComponenteFormacaoTecnica", 12)}
                For n As Integer = 1 To grupo.Item2
                    Dim nome = grupo.Item1 & n
                    Dim k = nome.ToLowerInvariant()
                    ' A stored row replaces the running Y, so the missing rows after it follow 16
                    ' points below it. For example, Especifica3 stored at 600 places a missing
                    ' Especifica4 at 584. Only the Y of a stored row is used.
                    If pos.ContainsKey(k) Then y = pos(k).Y
                    GetType(Verso).GetProperty(nome).SetValue(Back, y)
                    y -= 16
                Next
                ' This leaves an extra 16-point gap between groups. After Geral6 at 680, the
                ' running Y is 664 and then drops to 648 for Especifica1.
                y -= 16
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Positions of the fields of the secondary diploma of the Azores (table posicaoimpressao, model
    ''' DIPLOMASECUNDARIOACORES) and, for the back, the three points (subject, grade, grade in words)
    ''' of each row of subjects (model DIPLOMASECUNDARIOACORES_VERSO, fields Linha{n}_1 to Linha{n}_3).
    ''' </summary>
    Partial Public Class DiplomaSecundarioAcoresPrintHelper

        Partial Public Class Configuracao
            ''' <summary>
            ''' These points are set by the constructor through PosicoesImpressao.Carrega, using
            ''' model "DIPLOMASECUNDARIOACORES".
            ''' </summary>
            Public Property PosicaoNome As Ponto2D
            Public Property PosicaoNomeFiliacao1 As Ponto2D
            Public Property PosicaoNomeFiliacao2 As Ponto2D
            Public Property PosicaoDiaNascimento As Ponto2D
            Public Property PosicaoMesNascimento As Ponto2D
            Public Property PosicaoAnoNascimento As Ponto2D
            Public Property PosicaoNaturalidadeFeguesia As Ponto2D
            Public Property PosicaoNaturalidadeConselho As Ponto2D
            Public Property PosicaoAreaDeFormacao As Ponto2D
            Public Property PosicaoDecreto As Ponto2D
            Public Property PosicaoMedia As Ponto2D
            Public Property PosicaoEscola1 As Ponto2D
            Public Property PosicaoEscola2 As Ponto2D
            Public Property PosicaoFeguesiaEscola As Ponto2D
            Public Property PosicaoConselhoEscola As Ponto2D
            Public Property PosicaoLocalTermo As Ponto2D
            Public Property PosicaoDiaTermo As Ponto2D
            Public Property PosicaoMesTermo As Ponto2D
            Public Property PosicaoAnoTermo As Ponto2D
            Public Property PosicaoFolhaTermo As Ponto2D
            Public Property PosicaoAnoLivroTermo As Ponto2D
            Public Property PosicaoLocalEmissao As Ponto2D
            Public Property PosicaoDiaEmissao As Ponto2D
            Public Property PosicaoMesEmissao As Ponto2D
            Public Property PosicaoAnoEmissao As Ponto2D
            ''' <summary>The rows of subjects of the back: subject, grade and grade in words.</summary>
            Public Property PosicoesLinhas As New List(Of Ponto2D())
        End Class

        ''' <summary>Rows of subjects of the back of the form.</summary>
        Public Const NumeroLinhas As Integer = 26

        ''' <summary>
        ''' Config is created with the instance, so PosicoesLinhas starts empty and the constructor
        ''' fills it with exactly NumeroLinhas rows.
        ''' </summary>
        Public Property Config As New Configuracao

        ''' <summary>
        ''' Unlike MOD0026, each missing point here depends only on its own row number, so a stored
        ''' point does not shift the defaults of later rows. A stored point supplies both its X and
        ''' its Y.
        ''' </summary>
        Public Sub New()
            PosicoesImpressao.Carrega(Config, "DIPLOMASECUNDARIOACORES")
            ' The same key rules apply as for MOD0026: campo is lower-cased, a duplicate that
            ' differs only in case makes ToDictionary throw, and a null coordinate makes
            ' Convert.ToSingle throw.
            Dim pos = Db.Q("SELECT campo, x, y FROM posicaoimpressao WHERE modelo = @m", "m", "DIPLOMASECUNDARIOACORES_VERSO").Rows.Cast(Of DataRow)() _
                .ToDictionary(Function(r) Db.Str(r, "campo").ToLowerInvariant(), Function(r) New Ponto2D(Convert.ToSingle(r("x")), Convert.ToSingle(r("y"))))
            Dim xs = {60.0F, 300.0F, 420.0F}
            For n As Integer = 1 To NumeroLinhas
                ' A VB array declared with upper bound 2 has three elements, indexed 0 to 2, one
                ' for each of the subject, grade and grade-in-words columns.
                Dim linha(2) As Ponto2D
                For c As Integer = 0 To 2
                    ' The field number is the column index plus one. For example, row 3, c = 1
                    ' looks up "linha3_2".
                    Dim k = ("Linha" & n & "_" & (c + 1)).ToLowerInvariant()
                    ' The default Y steps down 18 points per row. Row 1 is at 760 and row 26 at
                    ' 760 - 18 * 25 = 310.
                    linha(c) = If(pos.ContainsKey(k), pos(k), New Ponto2D(xs(c), 760 - 18 * (n - 1)))
                Next
                ' Rows are added in order, so PosicoesLinhas(n - 1) holds the three points of row
                ' n.
                Config.PosicoesLinhas.Add(linha)
            Next
        End Sub
    End Class

End Namespace
