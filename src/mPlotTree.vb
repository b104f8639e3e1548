' Draws a phylogenetic-style tree and other shapes onto a GMap.NET map control. Each tip becomes a
' marker at its own latitude and longitude, each internal node is placed from its children's
' coordinates, and the branches are drawn as one continuous route that walks down to every child
' and back. PlotPGT reads the tree into mRootNode, which RePlot and RePlotVertical then reuse and
' re-position, so PlotPGT must run before either of them. mDictGeo and mRoutePoints are shared
' scratch state: a plotting call fills the name-to-coordinate table, the recursive walkers read it
' and append to the point list, and the table is then dropped. The point, polygon and rectangle
' helpers only add overlays and need no tree.
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers

Module mPlotTree
    ''' <summary>
    ''' Built-in marker table of 37 entries (indices 0 to 36), filled only when built-in markers are
    ''' requested; every lookup uses MarkerTypeInd Mod 37, so any non-negative index lands inside
    ''' it.
    ''' </summary>
    Private GMarkerType(36) As GMarkerGoogleType
    ''' <summary>
    ''' Custom marker image paths, 260 entries laid out as 10 colour groups of 26 letters, so index
    ''' = group * 26 + letter position; lookups use MarkerTypeInd Mod 260.
    ''' </summary>
    Private mMapMarker(259) As String
    ''' <summary>
    ''' OTU name to tip coordinate, rebuilt at the start of each tree plot, read by GetCoord and
    ''' GetCoordVertical when they reach a tip, then set to Nothing, so those walkers only work
    ''' while a plotting call is in progress.
    ''' </summary>
    Private mDictGeo As Dictionary(Of String, PointLatLng)
    ''' <summary>
    ''' This is set only after the built-in types are filled, and no call with built-in markers
    ''' fills that table again. Every call with custom markers fills the image path table.
    ''' </summary>
    Private mMarkerInitialized As Boolean
    ''' <summary>
    ''' Ordered points of the single branch route; each tree plot starts a new list and the route
    ''' walkers append to it in traversal order, so the order of Add calls is the drawing order.
    ''' </summary>
    Private mRoutePoints As List(Of PointLatLng)
    ''' <summary>
    ''' Latitude offset that GetCoord adds at every internal node; only RePlot sets it, so PlotPGT
    ''' uses 0 until a RePlot has run and the last RaiseVal after that.
    ''' </summary>
    Private mRaiseVal As Single = 0
    ''' <summary>
    ''' Multiplier applied to each node's BranchLen by GetCoordVertical; only RePlotVertical sets
    ''' it.
    ''' </summary>
    Private mScaleFactor As Single = 1
    ''' <summary>
    ''' Root of the tree built by PlotPGT; RePlot and RePlotVertical walk this same tree and
    ''' overwrite node Lat, Lng and BootstrapVal in place, so while it is still Nothing those two
    ''' cannot run.
    ''' </summary>
    Private mRootNode As MyNode
    Private Structure structPolygon
        Dim Polygon As PointLatLng()
        Dim NumPoint As Integer
    End Structure

    ''' <summary>
    ''' Fills exactly one of the two marker tables, chosen by bCustom, and leaves the other as it
    ''' was; callers decide when to call it with the pattern bCustomMarker OrElse Not
    ''' mMarkerInitialized.
    ''' </summary>
    Private Sub InitializeMarkerType(bCustom As Boolean)
        'This subroutine initializes the marker type, if bCustom is true, then we will be using the custom marker
        'If bCustom is false, then we will be using the default Google marker type

        If bCustom Then
            ' Paths are relative, so New Bitmap later resolves them against the process's current
            ' directory and the MapMarker folder must sit there at run time. For example,
            ' MarkerTypeInd 27 gives index 27, which is group 1 (brown), letter position 1, the B
            ' image.
            mMapMarker(0) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerA.png"
            mMapMarker(1) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerB.png"
            mMapMarker(2) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerC.png"
            mMapMarker(3) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerD.png"
            mMapMarker(4) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerE.png"
            mMapMarker(5) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerF.png"
            mMapMarker(6) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerG.png"
            mMapMarker(7) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerH.png"
            mMapMarker(8) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerI.png"
            mMapMarker(9) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerJ.png"
            mMapMarker(10) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerK.png"
            mMapMarker(11) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerL.png"
            mMapMarker(12) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerM.png"
            mMapMarker(13) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerN.png"
            mMapMarker(14) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerO.png"
            mMapMarker(15) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerP.png"
            mMapMarker(16) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerQ.png"
            mMapMarker(17) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerR.png"
            mMapMarker(18) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerS.png"
            mMapMarker(19) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerT.png"
            mMapMarker(20) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerU.png"
            mMapMarker(21) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerV.png"
            mMapMarker(22) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerW.png"
            mMapMarker(23) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerX.png"
            mMapMarker(24) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerY.png"
            mMapMarker(25) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerZ.png"

            mMapMarker(26) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerA.png"
            mMapMarker(27) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerB.png"
            mMapMarker(28) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerC.png"
            mMapMarker(29) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerD.png"
            mMapMarker(30) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerE.png"
            mMapMarker(31) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerF.png"
            mMapMarker(32) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerG.png"
            mMapMarker(33) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerH.png"
            mMapMarker(34) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerI.png"
            mMapMarker(35) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerJ.png"
            mMapMarker(36) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerK.png"
            mMapMarker(37) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerL.png"
            mMapMarker(38) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerM.png"
            mMapMarker(39) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerN.png"
            mMapMarker(40) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerO.png"
            mMapMarker(41) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerP.png"
            mMapMarker(42) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerQ.png"
            mMapMarker(43) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerR.png"
            mMapMarker(44) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerS.png"
            mMapMarker(45) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerT.png"
            mMapMarker(46) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerU.png"
            mMapMarker(47) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerV.png"
            mMapMarker(48) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerW.png"
            mMapMarker(49) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerX.png"
            mMapMarker(50) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerY.png"
            mMapMarker(51) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerZ.png"

            mMapMarker(52) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerA.png"
            mMapMarker(53) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerB.png"
            mMapMarker(54) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerC.png"
            mMapMarker(55) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerD.png"
            mMapMarker(56) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerE.png"
            mMapMarker(57) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerF.png"
            mMapMarker(58) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerG.png"
            mMapMarker(59) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerH.png"
            mMapMarker(60) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerI.png"
            mMapMarker(61) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerJ.png"
            mMapMarker(62) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerK.png"
            mMapMarker(63) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerL.png"
            mMapMarker(64) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerM.png"
            mMapMarker(65) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerN.png"
            mMapMarker(66) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerO.png"
            mMapMarker(67) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerP.png"
            mMapMarker(68) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerQ.png"
            mMapMarker(69) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerR.png"
            mMapMarker(70) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerS.png"
            mMapMarker(71) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerT.png"
            mMapMarker(72) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerU.png"
            mMapMarker(73) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerV.png"
            mMapMarker(74) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerW.png"
            mMapMarker(75) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerX.png"
            mMapMarker(76) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerY.png"
            mMapMarker(77) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerZ.png"

            mMapMarker(78) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerA.png"
            mMapMarker(79) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerB.png"
            mMapMarker(80) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerC.png"
            mMapMarker(81) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerD.png"
            mMapMarker(82) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerE.png"
            mMapMarker(83) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerF.png"
            mMapMarker(84) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerG.png"
            mMapMarker(85) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerH.png"
            mMapMarker(86) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerI.png"
            mMapMarker(87) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerJ.png"
            mMapMarker(88) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerK.png"
            mMapMarker(89) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerL.png"
            mMapMarker(90) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerM.png"
            mMapMarker(91) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerN.png"
            mMapMarker(92) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerO.png"
            mMapMarker(93) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerP.png"
            mMapMarker(94) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerQ.png"
            mMapMarker(95) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerR.png"
            mMapMarker(96) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerS.png"
            mMapMarker(97) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerT.png"
            mMapMarker(98) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerU.png"
            mMapMarker(99) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerV.png"
            mMapMarker(100) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerW.png"
            mMapMarker(101) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerX.png"
            mMapMarker(102) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerY.png"
            mMapMarker(103) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerZ.png"

            mMapMarker(104) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerA.png"
            mMapMarker(105) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerB.png"
            mMapMarker(106) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerC.png"
            mMapMarker(107) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerD.png"
            mMapMarker(108) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerE.png"
            mMapMarker(109) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerF.png"
            mMapMarker(110) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerG.png"
            mMapMarker(111) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerH.png"
            mMapMarker(112) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerI.png"
            mMapMarker(113) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerJ.png"
            mMapMarker(114) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerK.png"
            mMapMarker(115) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerL.png"
            mMapMarker(116) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerM.png"
            mMapMarker(117) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerN.png"
            mMapMarker(118) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerO.png"
            mMapMarker(119) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerP.png"
            mMapMarker(120) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerQ.png"
            mMapMarker(121) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerR.png"
            mMapMarker(122) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerS.png"
            mMapMarker(123) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerT.png"
            mMapMarker(124) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerU.png"
            mMapMarker(125) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerV.png"
            mMapMarker(126) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerW.png"
            mMapMarker(127) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerX.png"
            mMapMarker(128) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerY.png"
            mMapMarker(129) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerZ.png"

            mMapMarker(130) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerA.png"
            mMapMarker(131) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerB.png"
            mMapMarker(132) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerC.png"
            mMapMarker(133) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerD.png"
            mMapMarker(134) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerE.png"
            mMapMarker(135) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerF.png"
            mMapMarker(136) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerG.png"
            mMapMarker(137) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerH.png"
            mMapMarker(138) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerI.png"
            mMapMarker(139) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerJ.png"
            mMapMarker(140) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerK.png"
            mMapMarker(141) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerL.png"
            mMapMarker(142) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerM.png"
            mMapMarker(143) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerN.png"
            mMapMarker(144) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerO.png"
            mMapMarker(145) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerP.png"
            mMapMarker(146) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerQ.png"
            mMapMarker(147) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerR.png"
            mMapMarker(148) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerS.png"
            mMapMarker(149) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerT.png"
            mMapMarker(150) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerU.png"
            mMapMarker(151) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerV.png"
            mMapMarker(152) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerW.png"
            mMapMarker(153) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerX.png"
            mMapMarker(154) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerY.png"
            mMapMarker(155) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerZ.png"

            mMapMarker(156) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerA.png"
            mMapMarker(157) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerB.png"
            mMapMarker(158) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerC.png"
            mMapMarker(159) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerD.png"
            mMapMarker(160) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerE.png"
            mMapMarker(161) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerF.png"
            mMapMarker(162) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerG.png"
            mMapMarker(163) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerH.png"
            mMapMarker(164) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerI.png"
            mMapMarker(165) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerJ.png"
            mMapMarker(166) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerK.png"
            mMapMarker(167) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerL.png"
            mMapMarker(168) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerM.png"
            mMapMarker(169) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerN.png"
            mMapMarker(170) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerO.png"
            mMapMarker(171) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerP.png"
            mMapMarker(172) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerQ.png"
            mMapMarker(173) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerR.png"
            mMapMarker(174) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerS.png"
            mMapMarker(175) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerT.png"
            mMapMarker(176) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerU.png"
            mMapMarker(177) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerV.png"
            mMapMarker(178) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerW.png"
            mMapMarker(179) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerX.png"
            mMapMarker(180) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerY.png"
            mMapMarker(181) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerZ.png"

            mMapMarker(182) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerA.png"
            mMapMarker(183) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerB.png"
            mMapMarker(184) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerC.png"
            mMapMarker(185) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerD.png"
            mMapMarker(186) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerE.png"
            mMapMarker(187) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerF.png"
            mMapMarker(188) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerG.png"
            mMapMarker(189) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerH.png"
            mMapMarker(190) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerI.png"
            mMapMarker(191) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerJ.png"
            mMapMarker(192) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerK.png"
            mMapMarker(193) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerL.png"
            mMapMarker(194) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerM.png"
            mMapMarker(195) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerN.png"
            mMapMarker(196) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerO.png"
            mMapMarker(197) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerP.png"
            mMapMarker(198) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerQ.png"
            mMapMarker(199) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerR.png"
            mMapMarker(200) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerS.png"
            mMapMarker(201) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerT.png"
            mMapMarker(202) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerU.png"
            mMapMarker(203) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerV.png"
            mMapMarker(204) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerW.png"
            mMapMarker(205) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerX.png"
            mMapMarker(206) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerY.png"
            mMapMarker(207) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerZ.png"

            mMapMarker(208) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerA.png"
            mMapMarker(209) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerB.png"
            mMapMarker(210) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerC.png"
            mMapMarker(211) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerD.png"
            mMapMarker(212) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerE.png"
            mMapMarker(213) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerF.png"
            mMapMarker(214) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerG.png"
            mMapMarker(215) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerH.png"
            mMapMarker(216) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerI.png"
            mMapMarker(217) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerJ.png"
            mMapMarker(218) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerK.png"
            mMapMarker(219) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerL.png"
            mMapMarker(220) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerM.png"
            mMapMarker(221) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerN.png"
            mMapMarker(222) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerO.png"
            mMapMarker(223) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerP.png"
            mMapMarker(224) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerQ.png"
            mMapMarker(225) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerR.png"
            mMapMarker(226) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerS.png"
            mMapMarker(227) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerT.png"
            mMapMarker(228) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerU.png"
            mMapMarker(229) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerV.png"
            mMapMarker(230) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerW.png"
            mMapMarker(231) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerX.png"
            mMapMarker(232) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerY.png"
            mMapMarker(233) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerZ.png"

            mMapMarker(234) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerA.png"
            mMapMarker(235) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerB.png"
            mMapMarker(236) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerC.png"
            mMapMarker(237) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerD.png"
            mMapMarker(238) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerE.png"
            mMapMarker(239) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerF.png"
            mMapMarker(240) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerG.png"
            mMapMarker(241) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerH.png"
            mMapMarker(242) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerI.png"
            mMapMarker(243) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerJ.png"
            mMapMarker(244) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerK.png"
            mMapMarker(245) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerL.png"
            mMapMarker(246) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerM.png"
            mMapMarker(247) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerN.png"
            mMapMarker(248) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerO.png"
            mMapMarker(249) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerP.png"
            mMapMarker(250) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerQ.png"
            mMapMarker(251) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerR.png"
            mMapMarker(252) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerS.png"
            mMapMarker(253) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerT.png"
            mMapMarker(254) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerU.png"
            mMapMarker(255) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerV.png"
            mMapMarker(256) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerW.png"
            mMapMarker(257) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerX.png"
            mMapMarker(258) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerY.png"
            mMapMarker(259) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerZ.png"
        Else

            ' Index i holds enum value i + 1, so the table covers values 1 to 37 in order and
            ' value 0 is never used; for example, MarkerTypeInd 40 gives 40 Mod 37 = 3, which is
            ' value 4.
            GMarkerType(0) = CType(1, GMarkerGoogleType)
            GMarkerType(1) = CType(2, GMarkerGoogleType)
            GMarkerType(2) = CType(3, GMarkerGoogleType)
            GMarkerType(3) = CType(4, GMarkerGoogleType)
            GMarkerType(4) = CType(5, GMarkerGoogleType)
            GMarkerType(5) = CType(6, GMarkerGoogleType)
            GMarkerType(6) = CType(7, GMarkerGoogleType)
            GMarkerType(7) = CType(8, GMarkerGoogleType)
            GMarkerType(8) = CType(9, GMarkerGoogleType)
            GMarkerType(9) = CType(10, GMarkerGoogleType)
            GMarkerType(10) = CType(11, GMarkerGoogleType)
            GMarkerType(11) = CType(12, GMarkerGoogleType)
            GMarkerType(12) = CType(13, GMarkerGoogleType)
            GMarkerType(13) = CType(14, GMarkerGoogleType)
            GMarkerType(14) = CType(15, GMarkerGoogleType)
            GMarkerType(15) = CType(16, GMarkerGoogleType)
            GMarkerType(16) = CType(17, GMarkerGoogleType)
            GMarkerType(17) = CType(18, GMarkerGoogleType)
            GMarkerType(18) = CType(19, GMarkerGoogleType)
            GMarkerType(19) = CType(20, GMarkerGoogleType)
            GMarkerType(20) = CType(21, GMarkerGoogleType)
            GMarkerType(21) = CType(22, GMarkerGoogleType)
            GMarkerType(22) = CType(23, GMarkerGoogleType)
            GMarkerType(23) = CType(24, GMarkerGoogleType)
            GMarkerType(24) = CType(25, GMarkerGoogleType)

            GMarkerType(25) = CType(26, GMarkerGoogleType)
            GMarkerType(26) = CType(27, GMarkerGoogleType)
            GMarkerType(27) = CType(28, GMarkerGoogleType)
            GMarkerType(28) = CType(29, GMarkerGoogleType)
            GMarkerType(29) = CType(30, GMarkerGoogleType)
            GMarkerType(30) = CType(31, GMarkerGoogleType)
            GMarkerType(31) = CType(32, GMarkerGoogleType)
            GMarkerType(32) = CType(33, GMarkerGoogleType)
            GMarkerType(33) = CType(34, GMarkerGoogleType)
            GMarkerType(34) = CType(35, GMarkerGoogleType)
            GMarkerType(35) = CType(36, GMarkerGoogleType)
            GMarkerType(36) = CType(37, GMarkerGoogleType)

            mMarkerInitialized = True
        End If
    End Sub

    ''' <summary>
    ''' Plots a tree from sTree: one marker per OTU, then the branch route. OTUName, Lat, Lng and
    ''' MarkerTypeInd are parallel arrays read at indices 0 to NumOTU - 1, so each must hold at
    ''' least NumOTU entries. New overlays are added on top of whatever the map already shows. It
    ''' returns True whenever it completes; any failure surfaces as an exception.
    ''' </summary>
    Public Function PlotPGT(ByVal sTree As String, ByVal OTUName() As String, ByVal Lat() As Double,
                            ByVal Lng As Double(), ByVal MarkerTypeInd() As Integer, NumOTU As Integer,
                            inMap As GMapControl, Optional ByVal RouteWidth As Integer = 1,
                            Optional bCustomMarker As Boolean = True) As Boolean
        Dim MarkersOverlay As New GMapOverlay("markers")

        ' Custom paths are rewritten on every custom call, but the built-in table is filled only
        ' once. Because the two tables are independent, the first built-in call still fills
        ' GMarkerType even if earlier calls used custom markers.
        If bCustomMarker OrElse Not mMarkerInitialized Then
            InitializeMarkerType(bCustomMarker)
        End If

        'A dictionary to hold coordinates
        Dim TipCaption = ""
        ' A fresh table per call keeps names from an earlier plot from answering lookups for this
        ' tree.
        mDictGeo = New Dictionary(Of String, PointLatLng)

        'Now initialize new tree
        mRootNode = New MyNode

        ' ReadNHTree is given the tree string and the new empty root; GetCoord later looks up each
        ' tip by its Caption, so every tip caption produced here must match one of the OTUName
        ' entries.
        NHTreeRead.ReadNHTree(sTree, mRootNode, False, TipCaption, " ")

        'Now put all markers
        Dim Counter = 0
        Dim MarkerInd As Integer = 0
        Dim mMarkers As GMapMarker
        Dim pntLatLng As PointLatLng
        For Counter = 0 To NumOTU - 1
            'Now use different shape and color for different groups
            If bCustomMarker Then
                ' Mod wraps large indices, for example 265 Mod 260 = 5, the blue F image. VB's Mod
                ' keeps the sign of the left operand, so a negative MarkerTypeInd gives a negative
                ' index outside the array; indices must be zero or greater.
                MarkerInd = MarkerTypeInd(Counter) Mod 260
                ' Each marker loads its own Bitmap from disk; a missing image file makes the
                ' constructor throw and stops the plot partway through the loop.
                mMarkers = New GMarkerGoogle(New PointLatLng(Lat(Counter), Lng(Counter)), New Bitmap(mMapMarker(MarkerInd)))
                mMarkers.ToolTipText = OTUName(Counter)
            Else
                ' Same wrapping as the custom branch but over the 37 built-in entries, for example
                ' 38 Mod 37 = 1.
                MarkerInd = MarkerTypeInd(Counter) Mod 37
                mMarkers = New GMarkerGoogle(New PointLatLng(Lat(Counter), Lng(Counter)), GMarkerType(MarkerInd))
                mMarkers.ToolTipText = OTUName(Counter)
            End If

            MarkersOverlay.Markers.Add(mMarkers)

            pntLatLng.Lat = Lat(Counter)
            pntLatLng.Lng = Lng(Counter)
            ' Dictionary.Add throws on a key that is already present, so OTUName values must be
            ' distinct. pntLatLng is used without New and its fields are set directly, so it is a
            ' structure; each Add stores the current values, and reusing the variable on the next
            ' pass leaves earlier entries unchanged.
            mDictGeo.Add(OTUName(Counter), pntLatLng)
        Next
        ' Added before the route overlay, and nothing is cleared first, so calling PlotPGT twice
        ' stacks a second set of markers and branches over the first.
        inMap.Overlays.Add(MarkersOverlay)

        'Now plot the routes
        mRoutePoints = New List(Of PointLatLng)
        ' GetCoord must run first because AddRoutePoint reads the Lat and Lng that GetCoord writes
        ' into every node, and GetCoord in turn needs mDictGeo already filled by the loop above.
        GetCoord(mRootNode)
        AddRoutePoint(mRootNode)

        ' All branches become one GMapRoute built from the walk's point list; the walk doubles
        ' back through each parent, so the lines join into a single continuous line.
        Dim Route As New GMapRoute(mRoutePoints, "Tree")
        Route.Stroke = New Pen(Color.Red, RouteWidth)

        Dim RouteOverlay As New GMapOverlay("Trees")
        RouteOverlay.Routes.Add(Route)
        inMap.Overlays.Add(RouteOverlay)
        inMap.UpdateRouteLocalPosition(Route) 'This is the one the make the line appear on the map

        ' The table is only needed by GetCoord, so it is released once the route exists.
        mDictGeo = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Drops one marker at each Lat/Lng pair with no tree or route. The loop runs over Lat.Length,
    ''' so Lng and MarkerTypeInd must be at least as long as Lat.
    ''' </summary>
    Public Function PlotPointsLatLng(ByVal Lat() As Double, ByVal Lng() As Double, inMap As GMapControl,
                                     MarkerTypeInd() As Integer,
                                     Optional bCustomMarker As Boolean = True) As Boolean

        Dim MarkersOverlay As New GMapOverlay("markers")

        If bCustomMarker OrElse Not mMarkerInitialized Then
            InitializeMarkerType(bCustomMarker)
        End If

        Dim mMarkers As GMapMarker

        'Now put all markers
        Dim Counter = 0
        Dim MarkerInd As Integer = 0
        For Counter = 0 To Lat.Length - 1
            If bCustomMarker Then
                MarkerInd = MarkerTypeInd(Counter) Mod 260
                mMarkers = New GMarkerGoogle(New PointLatLng(Lat(Counter), Lng(Counter)), New Bitmap(mMapMarker(MarkerInd)))
            Else
                MarkerInd = MarkerTypeInd(Counter) Mod 37
                mMarkers = New GMarkerGoogle(New PointLatLng(Lat(Counter), Lng(Counter)), GMarkerType(MarkerInd))
            End If
            ' The tooltip is the point's zero-based position in the input arrays, not a name.
            mMarkers.ToolTipText = Counter.ToString()
            MarkersOverlay.Markers.Add(mMarkers)
        Next
        inMap.Overlays.Add(MarkersOverlay)

        Return True
    End Function

    ''' <summary>
    ''' Adds one marker per point in Points and reports progress on ProgressBar1 as it goes;
    ''' MarkerTypeInd must have at least Points.Count entries.
    ''' </summary>
    Public Function PlotPoints(ByVal Points As List(Of PointLatLng), inMap As GMapControl,
                               ByVal MarkerTypeInd() As Integer, ProgressBar1 As ProgressBar,
                               Optional bCustomMarker As Boolean = True) As Boolean
        Dim MarkersOverlay As New GMapOverlay("markers")

        If bCustomMarker OrElse Not mMarkerInitialized Then
            InitializeMarkerType(bCustomMarker)
        End If

        ProgressBar1.Minimum = 0
        ' Maximum is Count - 1 so that Value = Counter reaches exactly the maximum on the last
        ' point; with a single point both are 0.
        ProgressBar1.Maximum = Points.Count - 1

        Dim mMarkers As GMapMarker

        'Now put all markers
        Dim Counter As Integer
        Dim MarkerInd As Integer = 0
        For Counter = 0 To Points.Count - 1
            If bCustomMarker Then
                MarkerInd = MarkerTypeInd(Counter) Mod 260
                mMarkers = New GMarkerGoogle(Points(Counter), New Bitmap(mMapMarker(MarkerInd)))
            Else
                MarkerInd = MarkerTypeInd(Counter) Mod 37
                mMarkers = New GMarkerGoogle(Points(Counter), GMarkerType(MarkerInd))
            End If
            mMarkers.ToolTipText = Counter.ToString()
            MarkersOverlay.Markers.Add(mMarkers)

            ' Value follows the loop index and is reset to 0 after the loop, so the bar is left
            ' empty once all markers are built.
            ProgressBar1.Value = Counter
        Next
        ProgressBar1.Value = 0
        inMap.Overlays.Add(MarkersOverlay)

        Return True
    End Function

    ''' <summary>
    ''' Adds one filled polygon in a new overlay. Exactly two points are treated as opposite corners
    ''' of a latitude/longitude box; any other count is used as the vertex list in the given order.
    ''' </summary>
    Public Function PlotPolygon(ByVal Points As List(Of PointLatLng), inMap As GMapControl,
                                Optional ByVal RouteWidth As Integer = 1) As Boolean

        Dim RouteOverlay As New GMapOverlay("polygons")
        Dim pntLatLng As List(Of PointLatLng) = New List(Of PointLatLng)
        Dim Counter As Integer = 0

        ' Example: corners (10, 20) and (30, 40) give the ring (10, 20), (10, 40), (30, 40), (30,
        ' 20). Going round in this order keeps the edges from crossing.
        If Points.Count = 2 Then
            'Now develope 4 points based on the 2 points
            pntLatLng.Add(Points.Item(0))
            pntLatLng.Add(New PointLatLng(Points.Item(0).Lat, Points.Item(1).Lng))
            pntLatLng.Add(Points.Item(1))
            pntLatLng.Add(New PointLatLng(Points.Item(1).Lat, Points.Item(0).Lng))
        Else
            ' Points are copied in the caller's order, so that order must already trace the
            ' outline; a list of one or zero points passes straight through.
            For Counter = 0 To Points.Count - 1
                pntLatLng.Add(Points.Item(Counter))
            Next
        End If

        Dim ShellPath As New GMapPolygon(pntLatLng, "OnePolygon")
        ' Alpha 50 out of 255 gives a mostly transparent red fill under a solid red border of
        ' width RouteWidth.
        ShellPath.Fill = New SolidBrush(Color.FromArgb(50, Color.Red))
        ShellPath.Stroke = New Pen(Color.Red, RouteWidth)
        RouteOverlay.Polygons.Add(ShellPath)
        inMap.Overlays.Add(RouteOverlay)

        Return True
    End Function

    ''' <summary>
    ''' Builds the same four-corner box as the two-point case of PlotPolygon from two named corners.
    ''' The corners go round in order: lower left, same latitude at upperRight's longitude, upper
    ''' right, then back at lowerLeft's longitude.
    ''' </summary>
    Public Function PlotRectangle(ByVal lowerLeft As PointLatLng, ByVal upperRight As PointLatLng, inMap As GMapControl,
                                  Optional ByVal RouteWidth As Integer = 1) As Boolean
        Dim RouteOverlay As New GMapOverlay("polygons")
        Dim pntLatLng As List(Of PointLatLng) = New List(Of PointLatLng)

        'Now develope 4 points based on the 2 points
        pntLatLng.Add(lowerLeft)
        pntLatLng.Add(New PointLatLng(lowerLeft.Lat, upperRight.Lng))
        pntLatLng.Add(upperRight)
        pntLatLng.Add(New PointLatLng(upperRight.Lat, lowerLeft.Lng))

        Dim ShellPath As New GMapPolygon(pntLatLng, "OnePolygon")
        ShellPath.Fill = New SolidBrush(Color.FromArgb(50, Color.Red))
        ShellPath.Stroke = New Pen(Color.Red, RouteWidth)
        RouteOverlay.Polygons.Add(ShellPath)
        inMap.Overlays.Add(RouteOverlay)

        Return True
    End Function

    ''' <summary>
    ''' Redraws the tree held in mRootNode with new tip coordinates, marker indices and raise value,
    ''' replacing every overlay on the map. It does not reread any tree string, so PlotPGT must have
    ''' run first, and the tip captions of that tree must appear in OTUName.
    ''' </summary>
    Public Sub RePlot(ByRef OTUName() As String, ByVal Lat() As Double, ByVal Lng() As Double,
                      ByVal MarkerTypeInd() As Integer, inMap As GMapControl, ByVal NumOTU As Integer,
                      ByVal RaiseVal As Single, ByVal NewZoom As Double,
                      Optional ByVal RouteWidth As Integer = 1, Optional bCustomMarker As Boolean = True)

        Dim MarkersOverlay As New GMapOverlay("markers")
        ' Stored before GetCoord runs below, since GetCoord reads the field rather than taking a
        ' parameter.
        mRaiseVal = RaiseVal

        If bCustomMarker OrElse Not mMarkerInitialized Then
            InitializeMarkerType(bCustomMarker)
        End If

        ' Rebuilt from the current arrays, so tips can move; GetCoord then recomputes every
        ' internal node from these new tip positions.
        mDictGeo = New Dictionary(Of String, PointLatLng)
        Dim pntLatLng As PointLatLng
        Dim Counter = 0
        Dim MarkerInd As Integer = 0

        Dim mMarkers As GMapMarker
        For Counter = 0 To NumOTU - 1
            If bCustomMarker Then
                MarkerInd = MarkerTypeInd(Counter) Mod 260
                mMarkers = New GMarkerGoogle(New PointLatLng(Lat(Counter), Lng(Counter)), New Bitmap(mMapMarker(MarkerInd)))
                mMarkers.ToolTipText = OTUName(Counter)
            Else
                MarkerInd = MarkerTypeInd(Counter) Mod 37
                mMarkers = New GMarkerGoogle(New PointLatLng(Lat(Counter), Lng(Counter)), GMarkerType(MarkerInd))
                mMarkers.ToolTipText = OTUName(Counter)
            End If

            MarkersOverlay.Markers.Add(mMarkers)

            pntLatLng.Lat = Lat(Counter)
            pntLatLng.Lng = Lng(Counter)
            mDictGeo.Add(OTUName(Counter), pntLatLng)
        Next
        ' Clear removes every overlay, including those added by PlotPoints, PlotPolygon or
        ' PlotRectangle, before the new markers go on.
        inMap.Overlays.Clear()
        inMap.Overlays.Add(MarkersOverlay)
        ' The zoom is held at 6 while the route is built and updated, and only set to NewZoom
        ' after UpdateRouteLocalPosition at the end.
        inMap.Zoom = 6

        'Now plot the routes
        mRoutePoints = New List(Of PointLatLng)

        ' Walks the tree kept from PlotPGT, overwriting the Lat and Lng stored in its nodes from
        ' the previous plot.
        GetCoord(mRootNode)
        AddRoutePoint(mRootNode)

        Dim Route As New GMapRoute(mRoutePoints, "Tree")
        Route.Stroke = New Pen(Color.Red, RouteWidth)

        Dim RouteOverlay As New GMapOverlay("Trees")
        RouteOverlay.Routes.Add(Route)
        inMap.Overlays.Add(RouteOverlay)
        inMap.UpdateRouteLocalPosition(Route) 'This is the one the make the line appear on the map

        inMap.Zoom = NewZoom
        mDictGeo = Nothing
    End Sub

    ''' <summary>
    ''' Post-order walk: each tip takes its coordinate from mDictGeo, each internal node takes the
    ''' mean of its children plus mRaiseVal on latitude. Children are finished before their parent's
    ''' sums are taken, so the values bubble up from the tips to the root.
    ''' </summary>
    Private Sub GetCoord(ByVal InNode As MyNode)
        Dim InNodeLat As Double = 0
        Dim InNodeLng As Double = 0

        For Each mNode In InNode.Children
            If mNode.Tip Then
                Dim key As PointLatLng
                ' Indexing the dictionary throws KeyNotFoundException when a tip caption has no
                ' matching OTUName.
                key = mDictGeo(mNode.Caption)
                mNode.Lat = key.Lat
                mNode.Lng = key.Lng
            Else
                ' The recursion must finish before the sums below, so this child's Lat and Lng are
                ' already set when they are added in.
                GetCoord(mNode)
            End If
            InNodeLat += mNode.Lat
            InNodeLng += mNode.Lng
        Next

        'Compute Mean Lat and Lng
        InNode.Lat = mRaiseVal + (InNodeLat / InNode.Children.Count)
        InNode.Lng = (InNodeLng / InNode.Children.Count)
    End Sub

    ''' <summary>
    ''' Appends the branch route in depth-first order. For each child it adds parent then child,
    ''' recurses into internal children, and finally returns to the parent. For a parent P with tips
    ''' A and B the list becomes P, A, P, B, P, so one polyline draws every branch twice, out and
    ''' back, without lifting the pen.
    ''' </summary>
    Private Sub AddRoutePoint(ByVal InNode As MyNode)
        Dim pntLatLng As PointLatLng

        For Each mNode In InNode.Children
            pntLatLng = New PointLatLng(InNode.Lat, InNode.Lng)
            mRoutePoints.Add(pntLatLng)

            pntLatLng = New PointLatLng(mNode.Lat, mNode.Lng)
            mRoutePoints.Add(pntLatLng)

            ' The recursive call ends by adding the child's own point (the last Add below), so the
            ' next loop pass starts from the child and the line climbs back to InNode before going
            ' out to the next sibling.
            If Not mNode.Tip Then AddRoutePoint(mNode)
        Next

        ' The closing point returns the line to this node; the caller relies on it to continue
        ' from here.
        pntLatLng = New PointLatLng(InNode.Lat, InNode.Lng)
        mRoutePoints.Add(pntLatLng)
    End Sub

    ''' <summary>
    ''' Redraws the stored tree in a vertical layout, where each node has a stem rising in latitude
    ''' by its scaled branch length. The whole branch route is drawn in BranchColor, and the
    ''' parent-to-stem-top connectors are also drawn as separate routes in NonBranchColor. As with
    ''' RePlot, it reuses mRootNode from PlotPGT and clears all overlays first.
    ''' </summary>
    Public Sub RePlotVertical(ByRef OTUName() As String, ByVal Lat() As Double, ByVal Lng() As Double,
                              ByVal MarkerTypeInd() As Integer, inMap As GMapControl, ByVal NumOTU As Integer,
                              ByVal ScaleFactor As Single, ByVal NewZoom As Double,
                              ByVal NonBranchColor As Color, ByVal BranchColor As Color,
                              Optional ByVal RouteWidth As Integer = 1, Optional bCustomMarker As Boolean = True)

        Dim MarkersOverlay As New GMapOverlay("markers")
        ' Stored before GetCoordVertical runs, since that walker reads the field.
        mScaleFactor = ScaleFactor

        If bCustomMarker OrElse Not mMarkerInitialized Then
            InitializeMarkerType(bCustomMarker)
        End If

        mDictGeo = New Dictionary(Of String, PointLatLng)

        Dim pntLatLng As PointLatLng
        Dim Counter = 0
        Dim MarkerInd As Integer = 0
        Dim mMarkers As GMapMarker

        For Counter = 0 To NumOTU - 1
            If bCustomMarker Then
                MarkerInd = MarkerTypeInd(Counter) Mod 260
                mMarkers = New GMarkerGoogle(New PointLatLng(Lat(Counter), Lng(Counter)), New Bitmap(mMapMarker(MarkerInd)))
                mMarkers.ToolTipText = OTUName(Counter)
            Else
                MarkerInd = MarkerTypeInd(Counter) Mod 37
                mMarkers = New GMarkerGoogle(New PointLatLng(Lat(Counter), Lng(Counter)), GMarkerType(MarkerInd))
                mMarkers.ToolTipText = OTUName(Counter)
            End If

            MarkersOverlay.Markers.Add(mMarkers)

            pntLatLng.Lat = Lat(Counter)
            pntLatLng.Lng = Lng(Counter)
            mDictGeo.Add(OTUName(Counter), pntLatLng)
        Next
        inMap.Overlays.Clear()
        inMap.Overlays.Add(MarkersOverlay)
        inMap.Zoom = 6

        'Now plot the routes
        mRoutePoints = New List(Of PointLatLng)

        ' Fills Lat, Lng and BootstrapVal for every node; the route builder below reads all three,
        ' so it must come first.
        GetCoordVertical(mRootNode)

        'Before we add.  We need to know how many leaves we have
        Dim mTreeOverlay As New GMapOverlay("Trees")
        Dim mNonBranchOverlay As New GMapOverlay("NonBranch")
        ' One pass fills mRoutePoints with the full route and, at the same time, puts a two-point
        ' route for each parent-to-child connector into mNonBranchOverlay.
        AddRoutePointVerticalNew(mRootNode, mNonBranchOverlay, NonBranchColor, RouteWidth)

        Dim BranchPen As Pen
        ' The main route covers every segment, connectors included, all in BranchColor.
        Dim Route As New GMapRoute(mRoutePoints, "Tree")
        BranchPen = New Pen(BranchColor, RouteWidth)
        Route.Stroke = BranchPen

        mTreeOverlay.Routes.Add(Route)
        inMap.Overlays.Add(mTreeOverlay)
        ' When the two colours match, the connector overlay would only redraw the same lines in
        ' the same colour, so it is left off the map; its routes have still been built. It is
        ' added after the tree overlay when used.
        If NonBranchColor <> BranchColor Then
            inMap.Overlays.Add(mNonBranchOverlay)
        End If

        inMap.UpdateRouteLocalPosition(Route) 'This is the one the make the line appear on the map

        inMap.Zoom = NewZoom

        mDictGeo = Nothing
    End Sub

    ''' <summary>
    ''' Post-order walk like GetCoord, but with no raise. It stores each node's scaled branch length
    ''' in BootstrapVal, overwriting whatever that field held, and places each internal node at the
    ''' mean latitude of its children's stem tops, where a stem top is Lat + BootstrapVal.
    ''' </summary>
    Private Sub GetCoordVertical(ByVal InNode As MyNode)
        Dim InNodeLat As Double = 0
        Dim InNodeLng As Double = 0
        Dim InNodeBootstrapVal As Double = 0

        For Each mNode In InNode.Children
            If mNode.Tip Then
                Dim key As PointLatLng
                key = mDictGeo(mNode.Caption)
                mNode.Lat = key.Lat
                mNode.Lng = key.Lng

                ' For a tip the scaled length is computed here; internal children get theirs at
                ' the end of their own recursive call, so both kinds are ready for the sum below.
                mNode.BootstrapVal = mNode.BranchLen * mScaleFactor
            Else
                GetCoordVertical(mNode)
            End If
            InNodeLat += mNode.Lat
            InNodeLng += mNode.Lng
            InNodeBootstrapVal += mNode.BootstrapVal
        Next

        'Compute Mean Lat and Lng
        InNode.Lat = InNodeLat / InNode.Children.Count + InNodeBootstrapVal / InNode.Children.Count
        InNode.Lng = (InNodeLng / InNode.Children.Count)
        ' This node's own length is set only after its position, since its parent reads it to find
        ' this node's stem top and the last two Adds in the route walkers use it for this node's
        ' own stem.
        InNode.BootstrapVal = InNode.BranchLen * mScaleFactor
    End Sub

    ''' <summary>
    ''' Builds the same point sequence as AddRoutePointVerticalNew, but only into mRoutePoints, with
    ''' no separate connector routes.
    ''' </summary>
    Private Sub AddRoutePointVertical(ByVal InNode As MyNode)
        Dim pntLatLng As PointLatLng
        Dim mLat As Double

        For Each mNode In InNode.Children
            pntLatLng = New PointLatLng(InNode.Lat, InNode.Lng)
            mRoutePoints.Add(pntLatLng)

            ' mLat is the top of the child's stem: its latitude raised by its scaled branch length
            ' at the child's longitude.
            mLat = mNode.Lat + mNode.BootstrapVal
            pntLatLng = New PointLatLng(mLat, mNode.Lng)
            mRoutePoints.Add(pntLatLng)

            ' For a tip the line drops down the stem to the tip and climbs back to the stem top,
            ' so the next segment leaves from there back to InNode.
            If mNode.Tip Then
                pntLatLng = New PointLatLng(mNode.Lat, mNode.Lng)
                mRoutePoints.Add(pntLatLng)

                pntLatLng = New PointLatLng(mLat, mNode.Lng)
                mRoutePoints.Add(pntLatLng)

            Else
                AddRoutePointVertical(mNode)
            End If

        Next

        pntLatLng = New PointLatLng(InNode.Lat, InNode.Lng)
        mRoutePoints.Add(pntLatLng)

        ' Ends at the top of this node's own stem; the caller's next segment goes from here back
        ' to the parent.
        pntLatLng = New PointLatLng(InNode.Lat + InNode.BootstrapVal, InNode.Lng)
        mRoutePoints.Add(pntLatLng)
    End Sub

    ''' <summary>
    ''' Same walk as AddRoutePointVertical, and it also adds one two-point route per connector to
    ''' NonBranchOverlay. For root R with tips A and B the main list becomes R, Atop, A, Atop, R,
    ''' Btop, B, Btop, R, Rtop, where each top is the node's Lat plus its BootstrapVal.
    ''' </summary>
    Private Sub AddRoutePointVerticalNew(ByVal InNode As MyNode, ByRef NonBranchOverlay As GMapOverlay, ByVal NonBranchColor As Color, ByVal RouteWidth As Single)
        Dim pntLatLng As PointLatLng
        ' Static keeps the counter across every call in the process and it is never reset, so
        ' route names stay distinct across repeated replots.
        Static RouteNum As Integer = 0

        Dim mLat As Double
        Dim mLineNew As PointLatLng
        Dim mLatLineNew As PointLatLng
        Dim Route As GMapRoute
        Dim inPen As Pen

        For Each mNode In InNode.Children
            mLineNew = New PointLatLng(InNode.Lat, InNode.Lng)
            mRoutePoints.Add(mLineNew)

            mLat = mNode.Lat + mNode.BootstrapVal
            mLatLineNew = New PointLatLng(mLat, mNode.Lng)
            mRoutePoints.Add(mLatLineNew)

            ' This two-point route is the same parent-to-stem-top connector just added to the main
            ' list, drawn again on its own so it can take NonBranchColor.
            Route = New GMapRoute("Route" & RouteNum)
            RouteNum += 1
            Route.Points.Add(mLineNew)
            Route.Points.Add(mLatLineNew)
            ' Each connector gets its own Pen; the integer RouteWidth from RePlotVertical widens
            ' to Single on the way in.
            inPen = New Pen(NonBranchColor, RouteWidth)
            Route.Stroke = inPen
            NonBranchOverlay.Routes.Add(Route)

            If mNode.Tip Then
                ' Down the tip's stem and back up to its top, matching the main list so the next
                ' connector starts from the stem top.
                mLineNew = New PointLatLng(mNode.Lat, mNode.Lng)
                mRoutePoints.Add(mLineNew)

                mLatLineNew = New PointLatLng(mLat, mNode.Lng)
                mRoutePoints.Add(mLatLineNew)
            Else
                AddRoutePointVerticalNew(mNode, NonBranchOverlay, NonBranchColor, RouteWidth)
            End If
        Next

        ' Return to this node, then up its own stem, so the caller's next connector starts at this
        ' node's stem top.
        pntLatLng = New PointLatLng(InNode.Lat, InNode.Lng)
        mRoutePoints.Add(pntLatLng)

        pntLatLng = New PointLatLng(InNode.Lat + InNode.BootstrapVal, InNode.Lng)
        mRoutePoints.Add(pntLatLng)
    End Sub

End Module
