''' <summary>
''' Holds a tree of names for graphing: a branch keys its stations by name, each station keys its
''' parameters by name, and each parameter lists the measured and simulated stations and parameters
''' tied to it, with a depth range. Each Clone copies one level and calls Clone on the level below,
''' so a copied branch shares no dictionary, list or object with its source.
''' </summary>
Class clsBranch
    Friend Property Name As String
    Friend Property dictStations As New Dictionary(Of String, WRDB.Graph.clsStation)
    Friend Sub New(ByVal BranchName As String)
        Name = BranchName
    End Sub
    Friend Function Clone() As WRDB.Graph.clsBranch
        Clone = New WRDB.Graph.clsBranch(Name)
        With Clone
            .dictStations = New Dictionary(Of String, clsStation)
            For Each kvp As KeyValuePair(Of String, clsStation) In dictStations
                ' Each station is cloned, not shared, so edits to the copy's stations leave the
                ' original untouched.
                .dictStations.Add(kvp.Key, kvp.Value.Clone)
            Next
        End With
    End Function
End Class
Friend Class clsStation
    Friend Property Name As String
    Friend Property Length As Double

    Friend Property dictParameters As New Dictionary(Of String, clsParameter)

    Friend Sub New(ByVal StationName As String)
        Name = StationName
    End Sub

    Friend Function Clone() As WRDB.Graph.clsStation
        Clone = New WRDB.Graph.clsStation(Name)
        With Clone
            .Length = Length

            .dictParameters = New Dictionary(Of String, clsParameter)
            For Each kvp As KeyValuePair(Of String, clsParameter) In dictParameters
                ' Parameters are cloned too, which ends the deep copy at the parameter level.
                .dictParameters.Add(kvp.Key, kvp.Value.Clone)
            Next
        End With
    End Function
End Class

Friend Class clsParameter
    Friend Property Name As String
    Friend Property lstStationsMeas As New List(Of String)
    Friend Property lstParametersMeas As New List(Of String)
    Friend Property lstStationsSim As New List(Of String)
    Friend Property lstParametersSim As New List(Of String)

    ''' <summary>
    ''' The depth limits start at the extremes of Double, so any depth lies between them until they
    ''' are set.
    ''' </summary>
    Friend Property MinDepth As Double = Double.MinValue
    Friend Property MaxDepth As Double = Double.MaxValue

    Friend Sub New(ByVal ParmName As String)
        Name = ParmName
    End Sub

    Friend Function Clone() As WRDB.Graph.clsParameter
        Clone = New WRDB.Graph.clsParameter(Name)
        With Clone
            ' GetRange(0, Count) copies every item into the clone's own list; the strings
            ' themselves are shared.
            .lstStationsMeas.AddRange(lstStationsMeas.GetRange(0, lstStationsMeas.Count))
            .lstParametersMeas.AddRange(lstParametersMeas.GetRange(0, lstParametersMeas.Count))
            .lstStationsSim.AddRange(lstStationsSim.GetRange(0, lstStationsSim.Count))
            .lstParametersSim.AddRange(lstParametersSim.GetRange(0, lstParametersSim.Count))
            .MinDepth = MinDepth
            .MaxDepth = MaxDepth
        End With
    End Function
End Class
