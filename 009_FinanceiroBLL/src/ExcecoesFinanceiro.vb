''' <summary>
''' Declares one exception type for each finance business operation. Each derives straight from
''' Exception and adds no members, so only the type name tells a caller which operation failed. All
''' but the last two types offer the usual three constructors (none, a message, or a message plus an
''' inner exception), each passing straight to the matching Exception constructor. The business
''' objects raise them in two ways: with no arguments when a DAO reports False, and with the caught
''' exception's Message when anything inside their Try fails. None derives from another, so a Catch
''' for one type never catches a different one.
''' </summary>
Public Class AdicionarAReceberExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    ''' <summary>
    ''' Sets Message to the given text. AdicionarAReceberBo passes the caught exception's Message
    ''' here, so a DAO failure's text reaches the caller on this type.
    ''' </summary>
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    ''' <summary>
    ''' Keeps the original exception as InnerException, so its type and stack trace remain reachable
    ''' and ToString prints them after this exception's own text.
    ''' </summary>
    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
''' <summary>
''' Has no fields beyond Exception, so callers can tell it apart from its siblings only by its type
''' in a Catch clause.
''' </summary>
Public Class AlterarAReceberExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    ''' <summary>
    ''' The text given here is what Message returns; passing Nothing makes Exception fall back to
    ''' its default text naming the type.
    ''' </summary>
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
''' <summary>
''' ExcluirAReceberBo, ExcluirCX_RecebidasBo, ExcluirParcelasBo, Excluir_Custo_ProducaoBo and
''' Excluircx_PagasBo all throw this type, so catching it alone cannot tell which of those five
''' deletions failed.
''' </summary>
Public Class ExcluirAreceberExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    ''' <summary>
    ''' Those delete business objects pass ex.Message here; the caught exception object itself is
    ''' not attached.
    ''' </summary>
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
''' <summary>
''' ExcluirOrdemDePagamentoBo wraps any failure of its DAO call in this type, passing on the message
''' only.
''' </summary>
Public Class ExcluirApagarExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    ''' <summary>
    ''' Use this overload when the cause must survive the wrap: InnerException holds it, and it may
    ''' be Nothing, in which case this acts like the message-only form.
    ''' </summary>
    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
''' <summary>
''' The parameterless constructor leaves Message at the default text that Exception builds from the
''' type name.
''' </summary>
Public Class AdicionarCX_RECEBIDASExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class

''' <summary>
''' ExcluirCX_BancoBo, ExcluirCX_CAIXABo, ExcluirCX_CARTAObo, ExcluirCX_CHEQUEBo and
''' ExcluirCX_CofreBo all throw this type, so one Catch on it covers a failure in any of those five
''' deletions.
''' </summary>
Public Class ExcluirCX_CAIXAExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
''' <summary>
''' AdicionarCX_BancoBO throws this type from both its blocking and its awaitable method. On a False
''' result it throws it first with no arguments, then its own Catch rewraps it with that default
''' message.
''' </summary>
Public Class AdicionarCX_CAIXAExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    ''' <summary>
    ''' From AdicionarCX_BancoBO this receives either a DAO error's text or the default text of the
    ''' parameterless instance it threw itself.
    ''' </summary>
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
''' <summary>
''' Same three-constructor shape as its siblings; a handler must name this exact type, because a
''' Catch for a sibling type does not match it.
''' </summary>
Public Class AdicionarCX_PAGASExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
''' <summary>
''' Separate from ExcluirAreceberExceptions even though the delete business objects route to that
''' type, so a Catch for one never matches the other.
''' </summary>
Public Class ExcluirCX_RecebidasExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
''' <summary>
''' Only the parameterless, message and message-with-inner forms exist; any extra detail has to
''' travel inside the message text or the inner exception.
''' </summary>
Public Class AlterarCX_RecebidasExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
''' <summary>
''' AdcionarSequenciaRemessaBo throws this type both for a False DAO result and for any DAO error,
''' so the type alone does not show which of the two happened.
''' </summary>
Public Class AdcionarSequenciaRemessaExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    ''' <summary>
    ''' Gets either the caught error's text or, after a False result, the default text of the
    ''' parameterless instance.
    ''' </summary>
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
''' <summary>
''' Adds no members, so ToString prints only the type name, the message and, if given, the inner
''' exception with its stack.
''' </summary>
Public Class AdicionarPrevisaoPRExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
''' <summary>
''' Same construction rules as the types above; the type carries no state of its own, so instances
''' can be created with any of the three forms.
''' </summary>
Public Class AdicionarAPagarExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
Public Class ObterrelacaoContasPagasExCeptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
''' <summary>
''' Its name, like the others, is only a label for matching in Catch clauses; the behaviour is
''' exactly that of Exception.
''' </summary>
Public Class ObterRelacaoContasAReceberExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
Public Class ObterRelacaoContasRecebidasExceptios
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class

Public Class ObterClientesVencidosExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
''' <summary>
''' Message-only construction drops the cause; prefer the two-argument form when the original stack
''' trace matters.
''' </summary>
Public Class ObterPrevisaoPRExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
Public Class ObterSaldoDisponivelGeralExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class

''' <summary>
''' No custom properties are defined, so any data a handler needs must be placed in Message or
''' reached through InnerException.
''' </summary>
Public Class ObterGraficoExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class

Public Class ObterVencimentosPeriodoExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class

Public Class ObterFinanceirodoDiaExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class


''' <summary>
''' Behaves like every sibling: each constructor forwards to Exception and runs no other code.
''' </summary>
Public Class AlterarCX_VENDAExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class

Public Class ObterInformacaoPosicaoDoCaixaExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class

Public Class AlterarBcoExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
Public Class ObterRelacaobancosExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
''' <summary>
''' The parameterless form yields the system default message, which names this type but gives no
''' detail of the failure.
''' </summary>
Public Class ObterUltimoIDContasAReceberExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
Public Class ObterUltimaRemessaBcoExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
Public Class AlterarCaminhoRemessaExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
Public Class ObtemUltimoBoletoBancoSelecionadoExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class

''' <summary>
''' The inner-exception overload links the cause, and Exception.GetBaseException then walks down to
''' the deepest one.
''' </summary>
Public Class VerificaseSequenciaExisteRemessaExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
Public Class Adicionar_ReciboExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
''' <summary>
''' ExcluirReciboBo wraps its DAO errors in this type, passing on the message only.
''' </summary>
Public Class ExcluirReciboExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
Public Class Alterar_ReciboExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class

Public Class ObterRelacaoRecibosExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class


''' <summary>
''' Last of the three-constructor types; the two types below have only the message constructor.
''' </summary>
Public Class ObterRelacaoCX_BancoExceptions
    Inherits Exception
    ' Construtor padrão.
    Public Sub New()
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
''' <summary>
''' AlterarAPagarBo throws this type, for a False result and for any DAO failure.
''' </summary>
Public Class AlterarAPagarExceptions
    Inherits Exception
    ''' <summary>
    ''' The only constructor, so every instance needs a message: neither a parameterless New nor an
    ''' inner exception is available for this type.
    ''' </summary>
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class
''' <summary>
''' AdicionarCX_COFREBo throws this type, for a False result and for any DAO failure.
''' </summary>
Public Class AdicionarCX_COFREExceptions
    Inherits Exception
    ''' <summary>
    ''' As with AlterarAPagarExceptions, no other constructor exists, so a cause can only be
    ''' described in the message text.
    ''' </summary>
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class
