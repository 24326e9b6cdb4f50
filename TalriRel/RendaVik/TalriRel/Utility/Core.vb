Namespace RendaVik.TalriRel.Utility

    ''' <summary>
    ''' Facts about the product build itself. Its members are reached as Core.X and, through the
    ''' RendaVik.TalriRel.Utility import, also without the Core qualifier.
    ''' </summary>
    Public Module Core

        ''' <summary>
        ''' The product editions this code base is built as. Utility.CoreProduct says which one this
        ''' build is; callers also compare it with the plain number (1 is MivimexP1).
        ''' </summary>
        Public Enum Product
            MivimexP1 = 1
            MivimexP2 = 2
            VPSManager = 3
        End Enum

    End Module

End Namespace
