' The exceptions the Bo classes of this part throw, with the cause's message when there is one.

Public Class AdicionarDetalhesVendaExceptions : Inherits Exception
    Public Sub New(Optional message As String = Nothing)
        MyBase.New(message)
    End Sub
End Class

Public Class AdicionarES_PRODUTOExceptions : Inherits Exception
    Public Sub New(Optional message As String = Nothing)
        MyBase.New(message)
    End Sub
End Class

Public Class AdicionarParcelasExceptions : Inherits Exception
    Public Sub New(Optional message As String = Nothing)
        MyBase.New(message)
    End Sub
End Class

Public Class AdicionarSolicitExceptions : Inherits Exception
    Public Sub New(Optional message As String = Nothing)
        MyBase.New(message)
    End Sub
End Class

Public Class AlterarES_PRODUTOExceptions : Inherits Exception
    Public Sub New(Optional message As String = Nothing)
        MyBase.New(message)
    End Sub
End Class

Public Class ObterRelacaoDocumentosExceptions : Inherits Exception
    Public Sub New(Optional message As String = Nothing)
        MyBase.New(message)
    End Sub
End Class

Public Class ObterRelacaoFaturaExceptions : Inherits Exception
    Public Sub New(Optional message As String = Nothing)
        MyBase.New(message)
    End Sub
End Class

Public Class ObterRelacaoGenericExceptions : Inherits Exception
    Public Sub New(Optional message As String = Nothing)
        MyBase.New(message)
    End Sub
End Class

Public Class ObterRelacaoProdutosDocumentoExceptions : Inherits Exception
    Public Sub New(Optional message As String = Nothing)
        MyBase.New(message)
    End Sub
End Class

Public Class ObterUltimaNFCeExceptions : Inherits Exception
    Public Sub New(Optional message As String = Nothing)
        MyBase.New(message)
    End Sub
End Class

Public Class ObterUltimaNFeExceptions : Inherits Exception
    Public Sub New(Optional message As String = Nothing)
        MyBase.New(message)
    End Sub
End Class

Public Class ObterUltimosValoresNegociadosProdutoExceptions : Inherits Exception
    Public Sub New(Optional message As String = Nothing)
        MyBase.New(message)
    End Sub
End Class

Public Class ObterVendasDiaaDiaExceptions : Inherits Exception
    Public Sub New(Optional message As String = Nothing)
        MyBase.New(message)
    End Sub
End Class
