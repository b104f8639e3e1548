Imports GMap.NET
Module mSpatialEcol
    Public Function ConvexHullArea(ByVal Points As List(Of PointLatLng)) As Double
        Throw New NotImplementedException("SKELETON")
    End Function
    Public Function MinimumBoundingRectangleArea(ByVal Points As List(Of PointLatLng)) As Double
        Throw New NotImplementedException("SKELETON")
    End Function
    Public Function SubsampledConvexHullArea(ByVal Points As List(Of PointLatLng), ByVal N As Integer, ByVal NumSubSamples As Integer) As Double()
        Throw New NotImplementedException("SKELETON")
    End Function
    Public Function NearestNeighborDistancesKDTree(ByVal Points As List(Of PointLatLng)) As Double()
        Throw New NotImplementedException("SKELETON")
    End Function
    Public Function SubsampledNND(ByVal Points As List(Of PointLatLng), ByVal N As Integer, ByVal NumSubSamples As Integer, ByVal ProgressBar As ProgressBar) As Double()
        Throw New NotImplementedException("SKELETON")
    End Function
End Module
