' Exposes one shared, read-only HttpClient instance through a module-level field.
Imports System.Net.Http

Friend Module NetClient
    ''' <summary>
    ''' Gzip or deflate responses are decompressed automatically, and requests time out after
    ''' fifteen seconds.
    ''' </summary>
    Public ReadOnly Http As HttpClient = New HttpClient(New HttpClientHandler With {
        .AutomaticDecompression = System.Net.DecompressionMethods.GZip Or System.Net.DecompressionMethods.Deflate
    }) With {.Timeout = TimeSpan.FromSeconds(15)}
End Module
