' Extension helpers for fluent tests: a not-Nothing check, plus any-true and all-true folds over
' one flag and optional extra flags.
Namespace sxBasic
Friend Module VbLanguageExts
    <Runtime.CompilerServices.Extension()>
    Public Function IsNN(cv As Object) As Boolean
        Return cv IsNot Nothing
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function OrE(or1 As Boolean, ParamArray orx() As Boolean) As Boolean
        ' A Nothing or empty extras array adds nothing, so False.OrE() is False.
        Return If(or1 OrElse (orx IsNot Nothing AndAlso orx.Any(Function(x) x = True)), True, False)
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function AnA(or1 As Boolean, ParamArray orx() As Boolean) As Boolean
        ' With no extras the result is just the first flag, so True.AnA() is True.
        Return If(or1 AndAlso (orx Is Nothing OrElse Not orx.Any(Function(x) x = False)), True, False)
    End Function
End Module
End Namespace
