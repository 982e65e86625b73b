Imports norrarix.Measurements.SimTrans
Imports norrarix.Interfaces

Namespace norrarix.Plugins

    ''' <summary>
    ''' The program that loads the importers and exporters; it hands itself to each one through Initialize.
    ''' </summary>
    Public Interface IHost
    End Interface

    ''' <summary>
    ''' Imports points from another program.
    ''' </summary>
    Public Interface IPFImport
        Event ErrorOccured(msg As String)
        Event Message(msg As String)
        ReadOnly Property Author As String
        ReadOnly Property Description As String
        ReadOnly Property FileExtensions As List(Of String)
        ReadOnly Property SourceName As String
        ReadOnly Property Version As String
        Sub Initialize(Host As IHost)
        Function Import() As List(Of ISimPoint)
    End Interface

    ''' <summary>
    ''' Exports WGS84 points to another program's file.
    ''' </summary>
    Public Interface IWCExport
        Event ErrorOccured(msg As String)
        Event Message(msg As String)
        ReadOnly Property Author As String
        ReadOnly Property Description As String
        ReadOnly Property TargetName As String
        ReadOnly Property Version As String
        Sub Initialize(Host As IHost)
        Sub Export(Points As List(Of ISimWorldCord))
    End Interface

End Namespace

Namespace norrarix.Interfaces

    ''' <summary>
    ''' A point in WGS84 geodetic coordinates.
    ''' </summary>
    Public Interface ISimWorldCord
        ReadOnly Property Code As String
        ReadOnly Property Description As String
        ReadOnly Property LatitudeDecimal As Double
        ReadOnly Property LongitudeDecimal As Double
        ReadOnly Property Height As Double
    End Interface

End Namespace
