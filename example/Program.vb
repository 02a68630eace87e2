' Prints what ProASM reads from an assembly file: Example <assembly file> [internals]
Module Program

    ''' <summary>
    ''' Returns 2 when no file is given, 1 when loading fails, and 0 after printing everything.
    ''' </summary>
    Function Main(ByVal Args() As String) As Integer
        If Args.Length = 0 Then
            Console.WriteLine("Usage: Example <assembly file> [internals]")
            Return 2
        End If

        Dim Loader As New ProASM.NETAssemblyLoader
        ' The path is made absolute against the current directory first. LoadFile returns Nothing
        ' on any load failure and keeps the exception message in ErrorMessage.
        Dim Info As ProASM.INETAssemblyInfo = Loader.LoadFile(IO.Path.GetFullPath(Args(0)))
        If Info Is Nothing Then
            Console.WriteLine(Loader.ErrorMessage)
            Return 1
        End If

        Console.WriteLine("{0} {1}, CLR {2}, culture '{3}', key token '{4}'", Info.Name, Info.Version, Info.CLRVersion, Info.Culture, Info.PublicKeyToken)
        ' Any second argument, whatever its text, turns on the reading of non-public members. The
        ' second True asks for documentation, which PrintDoc prints above each item.
        Info.Read(Args.Length > 1, True)

        For Each Enm As Object In Info.Enums
            PrintEnum(Enm, "")
        Next
        For Each Mdl As ProASM.INETModule In Info.Modules
            PrintModule(Mdl, "")
        Next
        Info.Dispose()
        Return 0
    End Function

    ' Name, Scope and Doc are public members beyond the interfaces, so they are reached late-bound.
    Sub PrintEnum(ByVal Enm As Object, ByVal Indent As String)
        PrintDoc(Enm.Doc, Indent)
        ' DataType is Nothing for an enum whose underlying type is left at its default, so that
        ' case is printed as Integer.
        Console.WriteLine("{0}{1} Enum {2} As {3}", Indent, Enm.Scope, Enm.Name, If(Enm.DataType, "Integer"))
        For Each Constant As ProASM.INETEnumConstant In Enm.Constants
            Console.WriteLine("{0}    {1} = {2}", Indent, Constant.Name, Constant.Value)
        Next
    End Sub

    Sub PrintModule(ByVal Mdl As ProASM.INETModule, ByVal Indent As String)
        Dim Late As Object = Mdl
        PrintDoc(Late.Doc, Indent)
        Console.WriteLine("{0}{1} {2} {3}{4}", Indent, Late.Scope, Mdl.Type, Late.Name, Part("(Of ", Mdl.TypeParameters, ")"))
        ' Len of Nothing is 0, so a type with no reported base or interfaces gets no extra line.
        If Len(Mdl.Inherits) > 0 Then Console.WriteLine("{0}    Inherits {1}", Indent, Mdl.Inherits)
        If Len(Mdl.Implements) > 0 Then Console.WriteLine("{0}    Implements {1}", Indent, Mdl.Implements)

        For Each Proc As ProASM.INETProcedure In Mdl.Procedures
            PrintDoc(Proc.Doc, Indent & "    ")
            ' Info 0 is printed as nothing, so the brackets appear only when a flag is set, as in
            ' " [Shared]". A Sub with an empty return type also loses its As part.
            Console.WriteLine("{0}    {1} {2} {3}{4}({5}){6}{7}{8}", Indent, Proc.Scope, Proc.Type, Proc.Name, Part("(Of ", Proc.TypeParameters, ")"),
                              Proc.Parameters, Part(" As ", Proc.ReturnType), Part(" [", If(Proc.Info = 0, "", Proc.Info.ToString), "]"), Part(" Implements ", Proc.Implements))
        Next
        For Each Field As ProASM.INETField In Mdl.Fields
            Console.WriteLine("{0}    {1} {2} As {3}{4}", Indent, Field.Scope, Field.Name, Field.DataType, Part(" = ", Field.Value))
        Next
        For Each Enm As Object In Mdl.Enums
            PrintEnum(Enm, Indent & "    ")
        Next
        For Each Nested As ProASM.INETModule In Mdl.NestedModules
            ' Nested types recurse with four more spaces of indent.
            PrintModule(Nested, Indent & "    ")
        Next
    End Sub

    ' Text between Before and After, or nothing when Text is empty.
    Function Part(ByVal Before As String, ByVal Text As String, Optional ByVal After As String = "") As String
        ' Len of Nothing is 0, so Nothing behaves like an empty string. For example, Part(" As ",
        ' "System.Double") gives " As System.Double".
        Return If(Len(Text) > 0, Before & Text & After, "")
    End Function

    Sub PrintDoc(ByVal Doc As String, ByVal Indent As String)
        If Len(Doc) > 0 Then Console.WriteLine("{0}''' {1}", Indent, Doc.Trim)
    End Sub

End Module
