Namespace My.Resources
    Friend Module Resources
        ''' <summary>
        ''' The program's texts (Resources\langFile.resx), read through ResXResourceSet.
        ''' </summary>
        Friend ReadOnly Property langFile As Stream
            Get
                Return GetType(Resources).Assembly.GetManifestResourceStream("langFile.resx")
            End Get
        End Property
    End Module
End Namespace
