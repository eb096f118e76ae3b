Imports InovarServices

Namespace InovarServices.EnsinoBasico

    ''' <summary>Data of the certificates and diplomas (QR code of the document's link, learning and citizenship records).</summary>
    Partial Public Class ImpressoesService

        ''' <summary>
        ''' The table of the certificate's QR code: one row with Link and QRCode (the PNG image of
        ''' the QR code of the link); no row when there is no link.
        ''' </summary>
        Public Shared Function GetDTQRCode(link As String) As DataTable
            Dim dt As New DataTable("QRCode")
            dt.Columns.Add("Link", GetType(String))
            dt.Columns.Add("QRCode", GetType(Byte()))
            If String.IsNullOrWhiteSpace(link) Then Return dt
            Using gen As New QRCoder.QRCodeGenerator()
                Using data = gen.CreateQrCode(link.Trim(), QRCoder.QRCodeGenerator.ECCLevel.M)
                    Dim png As New QRCoder.PngByteQRCode(data)
                    dt.Rows.Add(link.Trim(), png.GetGraphic(10))
                End Using
            End Using
            Return dt
        End Function

        ''' <summary>
        ''' The student's learning records (registoaprendizagem) of a level (all when nivel is 0;
        ''' the professional school's too when temProfissional): AnoLectivo, Area, Descricao, Escola.
        ''' </summary>
        Public Shared Function GetDTAprendizagem(pkAluno As Integer, nivel As Integer, temProfissional As Boolean, nomeEscolaProfissional As String, anoCurricular123 As Boolean) As DataTable
            Return RegistosAluno("registoaprendizagem", "area", pkAluno, nivel, temProfissional, nomeEscolaProfissional)
        End Function

        ''' <summary>
        ''' The student's citizenship and development records (registocidadania) of a level, as
        ''' GetDTAprendizagem: AnoLectivo, Area (the domain), Descricao, Escola.
        ''' </summary>
        Public Shared Function GetDTCidadania(pkAluno As Integer, nivel As Integer, temProfissional As Boolean, nomeEscolaProfissional As String, anoCurricular123 As Boolean) As DataTable
            Return RegistosAluno("registocidadania", "dominio", pkAluno, nivel, temProfissional, nomeEscolaProfissional)
        End Function

        Private Shared Function RegistosAluno(tabela As String, colunaArea As String, pkAluno As Integer, nivel As Integer, temProfissional As Boolean, nomeEscolaProfissional As String) As DataTable
            Return Db.Q("SELECT coalesce(al.anolectivo, r.anolectivo::text, '') AS ""AnoLectivo"", coalesce(r." & colunaArea & ", '') AS ""Area"", coalesce(r.descricao, '') AS ""Descricao"", " &
                        "CASE WHEN coalesce(r.profissional, false) THEN @ep ELSE '' END AS ""Escola"" FROM " & tabela & " r LEFT JOIN anolectivo al ON al.ano = r.anolectivo AND al.fk_escola IS NULL " &
                        "WHERE r.fk_aluno = @a AND (@n = 0 OR r.fk_nivelensino = @n OR r.fk_nivelensino IS NULL) AND (@p OR NOT coalesce(r.profissional, false)) " &
                        "AND coalesce(r.validado, true) ORDER BY r.anolectivo, 2", "a", pkAluno, "n", nivel, "p", temProfissional, "ep", If(nomeEscolaProfissional, ""))
        End Function

    End Class

End Namespace
