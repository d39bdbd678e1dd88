''' <summary>
''' One record of a standard WRDB data table, as clsDataTable.InsertRecordFast writes it. Fields are
''' Objects, so values read from other databases (including DBNull) pass through as they are;
''' Nothing is written as NULL.
''' </summary>
Public Class clsDataRecord
    Public StationID As Object
    Public DateTime As Object
    Public PCode As Object
    Public Result As Object
    Public CCode As Object
    Public RCode As Object
    Public LEWPct As Object
    Public DepthM As Object
    Public Agency As Object
    Public Validated As Object
    Public TrackID As Object
    Public LCode As Object
    Public SCode As Object
    Public QCode As Object

    Public Sub New()
    End Sub

    Public Sub New(ByVal StationID As Object, ByVal DateTime As Object, ByVal PCode As Object, ByVal Result As Object, ByVal CCode As Object, ByVal RCode As Object,
                   ByVal LEWPct As Object, ByVal DepthM As Object, ByVal Agency As Object, ByVal Validated As Object, ByVal TrackID As Object,
                   ByVal LCode As Object, ByVal SCode As Object, ByVal QCode As Object)
        Me.StationID = StationID
        Me.DateTime = DateTime
        Me.PCode = PCode
        Me.Result = Result
        Me.CCode = CCode
        Me.RCode = RCode
        Me.LEWPct = LEWPct
        Me.DepthM = DepthM
        Me.Agency = Agency
        Me.Validated = Validated
        Me.TrackID = TrackID
        Me.LCode = LCode
        Me.SCode = SCode
        Me.QCode = QCode
    End Sub

    ''' <summary>Values in the order of clsDataTable's insert columns</summary>
    Friend Function Values() As Object()
        Return New Object() {StationID, PCode, DateTime, Result, RCode, CCode, Agency, LEWPct, DepthM, LCode, SCode, QCode, Validated, TrackID}
    End Function
End Class
