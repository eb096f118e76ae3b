Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports Gizmox.WebGUI.Common.Resources

Namespace InovarAlunos.EmbeddedResources

    ''' <summary>
    ''' The program's own icons and images. Each is an image resource named after its member
    ''' ("&lt;name&gt;.png"), read from the assembly's embedded resources or the resources folder.
    ''' </summary>
    Public NotInheritable Class MyResources

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Builds the handle from the enum member's name plus ".png", relative to the MyResources
        ''' type, so a member's name must match its resource file name exactly; for example [error]
        ''' looks for "error.png" and _48 for "_48.png".
        ''' </summary>
        Public Shared Function GetIcon(ByVal icon As MyResourcesIcons) As AssemblyResourceHandle
            Return New AssemblyResourceHandle(GetType(MyResources), icon.ToString() & ".png")
        End Function

        ''' <summary>
        ''' Same naming rule as GetIcon, applied to the MyResourcesImages members.
        ''' </summary>
        Public Shared Function GetImage(ByVal image As MyResourcesImages) As AssemblyResourceHandle
            Return New AssemblyResourceHandle(GetType(MyResources), image.ToString() & ".png")
        End Function

        ''' <summary>
        ''' An image handle over the picture in the bytes, scaled to the width and height asked
        ''' (a size of 0 follows the other one, keeping the picture's proportions; both 0 keep its size).
        ''' </summary>
        Public Shared Function GetImageHandlerFromBytes(ByVal bytes As Byte(), ByVal width As Integer, ByVal height As Integer) As ImageResourceHandle
            ' A new GUID name ("N" format: hex digits, no hyphens) is made on each call, so every
            ' returned handle, scaled or not, has its own name.
            Dim name As String = Guid.NewGuid().ToString("N") & ".png"
            ' Nothing to scale in three cases: bytes are Nothing, bytes are empty, or both sizes
            ' are 0 or less. The handle then wraps the bytes exactly as given.
            If bytes Is Nothing OrElse bytes.Length = 0 OrElse (width <= 0 AndAlso height <= 0) Then Return New ImageResourceHandle(bytes, name)
            Try
                ' The memory stream stays open for as long as the image is used, because GDI+
                ' reads from the stream behind an Image created by Image.FromStream. The Using
                ' disposes of the image first, then the stream.
                Using ms As New MemoryStream(bytes), source = Image.FromStream(ms)
                    Dim w As Integer = width, h As Integer = height
                    ' A missing width follows the height and the picture's proportions. For
                    ' example, a 200x100 picture with height 50 gets w = round(200*50/100) = 100.
                    ' Math.Max keeps the result at 1 pixel or more, and the CDbl division avoids
                    ' integer truncation.
                    If w <= 0 Then w = Math.Max(1, CInt(Math.Round(source.Width * h / CDbl(source.Height))))
                    ' Runs after the width has been filled in, so the height can follow a width
                    ' that was given or derived. For example, a 200x100 picture with width 300
                    ' gets h = round(100*300/200) = 150.
                    If h <= 0 Then h = Math.Max(1, CInt(Math.Round(source.Height * w / CDbl(source.Width))))
                    ' When both sizes are given, the picture is stretched to exactly w by h, and
                    ' its proportions are not kept.
                    Using scaled As New Bitmap(w, h)
                        Using g = Graphics.FromImage(scaled)
                            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                            g.DrawImage(source, 0, 0, w, h)
                        End Using
                        Using outStream As New MemoryStream()
                            ' The output is always PNG, whatever format the input bytes were,
                            ' which matches the ".png" name.
                            scaled.Save(outStream, ImageFormat.Png)
                            Return New ImageResourceHandle(outStream.ToArray(), name)
                        End Using
                    End Using
                End Using
            Catch ex As ArgumentException
                ' An ArgumentException, such as from bytes that are not a readable image, falls
                ' back to a handle over the unchanged bytes instead of failing.
                Return New ImageResourceHandle(bytes, name)
            End Try
        End Function

    End Class

    ''' <summary>
    ''' Only each member's name is used, as the resource file name, so a new member needs an
    ''' embedded "&lt;name&gt;.png" with that exact name.
    ''' </summary>
    Public Enum MyResourcesIcons
        Activate25_25
        Add24_24
        Add25_25
        AdicionarReuniaoOficio
        Anexo
        Animation25_25
        Apagar16
        ArrowSimpleComplete
        AtualizarMISI
        AtualizarSige
        AtualizarSigeAluno
        BackupGZ25_25
        BookArchive25_25
        BookLineal
        BtAvatar
        BtSair
        Calendario
        Chat20
        ChatIA20
        CollapseBarra
        Configurar
        ContactosAdicionar
        ContactosRemover
        CopiarGris16
        Copy25_25
        CopyGZ25_25
        Dashboard18
        Delete25_25
        DeleteInctiveNowGRID
        DeleteNG25_25
        DeleteNoTextWhite
        DeleteNowGRID
        DeleteWhite
        DownLoadGZ
        DownloadCircle16_16
        EMailWarning
        EditPencilRedNG25_25
        EditarOnGrid
        Email25_25
        EscolherData
        Excel25_25
        ExpandBarra
        Exportar
        FlatLeft
        FlatRight
        Floppy24_24
        GerirPermissoes
        ImageInterrotacao
        ImagePrint
        Impresora
        Imprimir2020
        Info
        InformacoesGZ25_25
        Information16_16
        InovarProfessor
        LetraA
        LetraC
        LetraCT
        LetraD
        LetraE
        LetraEA
        LetraF
        LetraH
        LetraI
        LetraIFundoAzul
        LetraJ
        LetraM
        LetraN
        LetraP
        LetraPFundoAzul
        LetraR
        LetraRGPD
        LetraS
        LetraT
        LetraV
        LetraW
        LupaMaisDetalhes
        LupaMenosDetalhes
        LupaProcurar
        MaisColagemFlat
        MensagemApagar
        MensagemNova
        Mensagens
        MensagensPorLer
        MenuCini30_30
        MenusMINi16_16
        Migrar
        MinhasPesquisas2_20
        Nao
        Ok16
        OkGZ
        PesquisaAjuda18
        Pesquisar25_25
        Preview25_25
        PrintGZ25_25
        Refresh20_20
        RefreshGZ
        Save20_20
        Save20_20Vermelho
        Save24_24
        SaveGZ
        SaveGrandeVermelho
        SaveInactivoGZ72_29
        Save_Animado
        SetaDownPretoNovo
        SetaDuplaAbaixo
        SetaDuplaAcima
        SetaEsquerda25_25
        SetaUpPretoNovo
        Sim
        SyncOficio_24_24
        SyncTabela24_24
        Vassoura21_21
        ViewGZ25_25
        VisualizarOnGrid
        YouTube25_90
        Zip25_25
        _48
        alerta25
        deleteCrossIcone16
        editPencelIcon16
        [error]
        icon_Apagar
        information
    End Enum

    ''' <summary>
    ''' As with the icons, each member's name is the resource name that GetImage loads.
    ''' </summary>
    Public Enum MyResourcesImages
        FundoPopUp
        UserDefaultPhoto
        VerdeGradient
    End Enum

End Namespace
