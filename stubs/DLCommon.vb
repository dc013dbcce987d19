' Stand-in for GalteZa's DLProductInfo and DLCommonFunctions, an outside library that no registry
' serves: where the maker's other products are installed, and command-line helpers.
Namespace GalteZa.Common
    Public Class DLProductInfo

        Public Enum ProductsEnum
            DLSqlTableZip = 0
            DLSqlTableClip = 1
            DLFileExplorer = 2
            DLLogTableViewer = 3
            DLDataProfiler = 4
        End Enum

        Private ReadOnly _wrapper As DLProjectWrapper

        Public Sub New(wrapper As DLProjectWrapper)
            _wrapper = wrapper
        End Sub

        ''' <summary>The product's program, looked for by its enum name (with or without .exe)
        ''' in each folder of PATH; "" when it is not installed.</summary>
        Public Function GetProductExecutable(product As ProductsEnum) As String
            For Each folder In (If(Environment.GetEnvironmentVariable("PATH"), "")).Split(IO.Path.PathSeparator)
                For Each name In {product.ToString(), product.ToString() & ".exe"}
                    If folder <> "" AndAlso IO.File.Exists(IO.Path.Combine(folder, name)) Then Return IO.Path.Combine(folder, name)
                Next
            Next
            If _wrapper IsNot Nothing Then _wrapper.WriteDebug(product.ToString() & " is not installed", "DLProductInfo", DLLogger.LogSeverity_Enum.Information)
            Return ""
        End Function

    End Class

    Public Class DLCommonFunctions

        ''' <summary>The first argument that starts with argName, or Nothing.</summary>
        Public Function ParseCommandLineArgs(args As String(), argName As String) As String
            If args Is Nothing Then Return Nothing
            Return args.FirstOrDefault(Function(a) a IsNot Nothing AndAlso a.StartsWith(argName, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>The text after the separator in the argument argName, or Nothing.</summary>
        Public Function ParseCommandLineValues(args As String(), argName As String, separator As String, caseSensitive As Boolean) As String
            Dim comparison = If(caseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            For Each a In If(args, New String() {})
                If a IsNot Nothing AndAlso a.StartsWith(argName & separator, comparison) Then Return a.Substring(argName.Length + separator.Length)
            Next
            Return Nothing
        End Function

        ''' <summary>True when value is a guid; braces around it count only with allowBraces.</summary>
        Public Function IsGuid(value As String, allowBraces As Boolean) As Boolean
            Dim parsed As Guid
            If value Is Nothing Then Return False
            If Not allowBraces AndAlso value.Contains("{") Then Return False
            Return Guid.TryParse(value, parsed)
        End Function

    End Class
End Namespace
