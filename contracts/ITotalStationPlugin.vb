Imports norrarix.Measurements.SimTrans

Namespace norrarix.Measurements.Plugin

    ''' <summary>
    ''' The program that loads the converters; it hands itself to each one through Initialize.
    ''' </summary>
    Public Interface IHost
    End Interface

    ''' <summary>
    ''' A total station file converter: reads one file format into setups, measurements and known points.
    ''' </summary>
    Public Interface ITotalStationPlugin
        Event ErrorOccuredInFile(msg As String)
        Event Message(msg As String)
        ReadOnly Property Author As String
        ReadOnly Property FormatName As String
        ReadOnly Property TotalStationName As String
        ReadOnly Property Version As String
        ReadOnly Property FileExtensions As List(Of String)
        Sub Initialize(Host As IHost)
        Function Convert(FullPathFileName As String) As ISimFJ
    End Interface

End Namespace
