Namespace My.Resources

    ''' <summary>
    ''' The project's resources. The card machine animations are GIF files embedded from the
    ''' Resources folder (blank placeholders until the art is supplied).
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private Function Imagem(ByVal byNome As String) As System.Drawing.Bitmap
            Return New System.Drawing.Bitmap(GetType(Resources).Assembly.GetManifestResourceStream("TEF." & byNome & ".gif"))
        End Function

        Friend ReadOnly Property MaquinaCartao_Inserindo() As System.Drawing.Bitmap
            Get
                Return Imagem("MaquinaCartao_Inserindo")
            End Get
        End Property

        Friend ReadOnly Property MaquinaCartao_Retirando() As System.Drawing.Bitmap
            Get
                Return Imagem("MaquinaCartao_Retirando")
            End Get
        End Property

        Friend ReadOnly Property MaquinaCartao_Senha() As System.Drawing.Bitmap
            Get
                Return Imagem("MaquinaCartao_Senha")
            End Get
        End Property
    End Module
End Namespace
