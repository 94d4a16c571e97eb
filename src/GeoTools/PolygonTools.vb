' Builds new polygon or line feature classes from an input feature class by handing the geometry
' to an external helper program. Each public tool follows the same sequence: a WTmoduleClass call
' writes the input geometry to a temporary file, the helper at m_etgw runs with a command-line
' switch and the file paths, and the code waits for it and reads its exit code. A second
' WTmoduleClass call then turns the helper's output file into the result feature class, and both
' temporary files are deleted. ETE_BuildPolygons tries ETE_BuildPolygonsN and ETE_BuildPolygonsP
' in an order it picks, falling back to the other unless the user cancelled. Errors are shown
' through InputDialogs, and the functions then return Nothing.
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.AnalysisTools
Imports System.IO
Imports System.Configuration.Install
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports GeoWizardsInterop
Imports ETWizard102.Pub

Namespace GeoTools
Partial Module PolygonTools

  ''' <summary>
  ''' Full path of the helper executable: the add-in's install folder joined with c_etgwDir. Every
  ''' tool below starts this same program and selects the operation with its first switch.
  ''' </summary>
  Private m_etgw As String = My.Application.Info.DirectoryPath & c_etgwDir
  ''' <summary>
  ''' While this stays False, every tool takes the Else branch that starts the helper as a separate
  ''' process and waits for it.
  ''' </summary>
  Private m_Use_Mutext As Boolean = False

#Region "GW_Functions"

#Region "Create Thiessen"

  ''' <summary>
  ''' Writes the input's points to a temporary file, has the helper build polygons around them into
  ''' a second file, then creates the feature class sOutName from that file. Returns Nothing after
  ''' showing a message when fewer than three points are written, when the helper reports an error,
  ''' or when an exception occurs. Returns Nothing without a message when the helper reports a
  ''' cancel.
  ''' </summary>
  Function ETE_CreateThiessen(ByRef pInFeatureClass As IFeatureClass, _
                              ByVal sOutName As String, _
                              ByRef dBufferDist As Double, _
                              ByVal bAtt As Boolean, _
                              ByRef sMessage As String) As IFeatureClass

    Dim iCancel As Integer
    Dim pApp As IApplication = CType(AppState.MxApplication, IApplication)
    Dim ptFC As IFeatureClass = Nothing
    iCancel = 0
    Try
      ' The application window handle is passed as the last helper argument. It is 0 when AppState
      ' holds no application.
      Dim owner As Integer
      If pApp Is Nothing Then
        owner = 0
      Else
        owner = pApp.hWnd
      End If

      Dim pDSID As String = c_ptDSID
      Dim sPtOwner As String = c_pntFCOwner
      Dim pSRef As ISpatialReference = Nothing
      ' The default point density of the input becomes the third comma-separated value sent to the
      ' helper.
      Dim dPntDens As Double = GeoHelpers.Get_DefaultPointDensity(pInFeatureClass)
      Dim dZvalue As Double = 0.0

      'Create a DGD. Otherwise there will be point duplications from different polygons
      'and the user is not aware of it
      Dim sDGD As String
      ' GetTempFileName creates an empty file at once, so the path exists and the cleanup below
      ' finds and deletes it even if nothing is written to it.
      sDGD = My.Computer.FileSystem.GetTempFileName()

      'This call creates a DGD file from polygon boundaries, get the text file name of the DGD file back
      Dim ETWTool As New WTmoduleClass
      Dim iRet As Integer
      ' Passed unchanged to the point writer. The aggregate and gap tools pass 1000 in the same
      ' position, this tool and the centerline tool pass 300.
      Dim iMaxPtDens As Integer = 300

      ' Returns the number of points written and fills sMessage on failure. A null spatial
      ' reference and a Z value of 0 are passed.
      iRet = ETWTool.ETM_WritePointCoords(pInFeatureClass, sDGD, c_pFldID, pSRef, dZvalue, iMaxPtDens, sPtOwner, pDSID, sMessage)

      ' A negative count is an error described in sMessage. Fewer than three points cannot form
      ' Thiessen polygons, so the tool removes the point file and stops before starting the helper.
      If iRet < 3 Then My.Computer.FileSystem.DeleteFile(sDGD)
      If iRet < 0 Then
        InputDialogs.ShowMessage(sMessage, c_asmTitle, False)
        Return Nothing
      ElseIf iRet < 3 Then
        InputDialogs.ShowMessage("There is not enough points available to create Thiessen Polygons.", c_asmTitle, False)
        Return Nothing
      End If

      Dim sPolys As String
      ' Second temporary file where the helper writes its result. It is read back by
      ' ETM_CreateThiessen.
      sPolys = My.Computer.FileSystem.GetTempFileName()
      If m_Use_Mutext = True Then
      Else
        Dim sAppFolder As String = My.Application.Info.DirectoryPath
        Dim nProcess As New Process
        Dim nProcId As Integer
        nProcess.StartInfo.FileName = m_etgw
        ' Invariant formatting keeps the decimal separator a point. With a comma-decimal culture,
        ' 2.5 would otherwise become "2,5" and be split into two values by the comma-separated
        ' argument list.
        Dim PntDens As String = ET_FormatDoubleInvariant(dPntDens)
        Dim BuffDist As String = ET_FormatDoubleInvariant(dBufferDist)
        ' All paths and numbers go inside one quoted argument, separated by commas, followed by
        ' -101 and the owner handle. For example: -ThiessenPolys "in.tmp,out.tmp,0.5,10" -101
        ' "1234.
        nProcess.StartInfo.Arguments = "-ThiessenPolys """ & sDGD & "," & sPolys & "," _
                                        & PntDens & "," & BuffDist _
                                        & """ -101 """ & owner.ToString()
        nProcess.Start()
        nProcId = nProcess.Id
        ' Blocks the calling thread until the helper ends. The exit code is the only status the
        ' helper returns.
        nProcess.WaitForExit()

        Dim iExCode As Integer = 0
        ' If the process does not report as exited, iExCode stays 0 and falls into the error
        ' branch below with code 0.
        If nProcess.HasExited = True Then
          iExCode = nProcess.ExitCode
        End If
        nProcess.Dispose()

        ' A negative exit code means success, and its magnitude is the count handed to the create
        ' call. For example, -250 gives iNoPts = 250.
        If iExCode < 0 Then
          Dim iNoPts As Integer = -iExCode
          ptFC = ETWTool.ETM_CreateThiessen(pInFeatureClass, sOutName, sPolys, iNoPts, bAtt, sPtOwner, pDSID)
        ElseIf iExCode = 1000001 Then
          iCancel = -1
        Else
          ' Any other exit code, including 0, is shown to the user with the code appended, and the
          ' function returns Nothing.
          Dim sTmp As String
          sTmp = c_pMsgErrCode & CStr(iExCode)
          InputDialogs.ShowMessage(sTmp, c_asmTitle, False)
        End If

      End If
      ' Deletion errors are swallowed so that a locked temporary file cannot discard a feature
      ' class that was already created.
      If My.Computer.FileSystem.FileExists(sDGD) = True Then
        Try
          My.Computer.FileSystem.DeleteFile(sDGD)
        Catch ex As Exception
        End Try
      End If

      If My.Computer.FileSystem.FileExists(sPolys) = True Then
        Try
          My.Computer.FileSystem.DeleteFile(sPolys)
        Catch ex As Exception
        End Try
      End If
      Return ptFC
    Catch ex As Exception
      ' Any exception ends the tool with a message built from its text and
      ' GeoHelpers.GetErrorInfo. Temporary files created before the failure are not deleted on
      ' this path.
      InputDialogs.ShowMessage(c_pMsgTotalError & ex.Message & GeoHelpers.GetErrorInfo(), c_asmTitle, False)
      Return Nothing
    End Try
  End Function

#End Region

#Region "AggregatePolygons"

  ''' <summary>
  ''' Writes polygon boundaries to a temporary file using half of dAggTol, has the helper aggregate
  ''' them with the -AggPolys switch, and builds sOutFileName from the result with an area
  ''' tolerance. Returns Nothing on write failure, on a helper error or cancel, or on an exception.
  ''' </summary>
  Function ETE_AggregatePolygons(ByRef pInFeatureClass As IFeatureClass, _
                                 ByVal sOutFileName As String, _
                                 ByVal dAggTol As Double, _
                                 ByVal dAreaTol As Double, _
                                 ByRef sMessage As String) As IFeatureClass

    Dim iCancel As Integer
    Dim pApp As IApplication = CType(AppState.MxApplication, IApplication)
    Dim newFC As IFeatureClass = Nothing
    Dim pSRef As ISpatialReference = Nothing
    Dim pGeoDS As IGeoDataset = Nothing
    Try
      Dim owner As Integer
      If pApp Is Nothing Then
        owner = 0
      Else
        owner = pApp.hWnd
      End If
      Dim pDSID As String = c_ptDSID
      ' Assigning the feature class to an IGeoDataset variable queries that interface on the same
      ' COM object, which exposes its spatial reference.
      pGeoDS = pInFeatureClass
      pSRef = pGeoDS.SpatialReference
      Dim ZValue As Double
      ' The default point density is sent to the helper as the third value, named sCentValue
      ' there.
      ZValue = GeoHelpers.Get_DefaultPointDensity(pInFeatureClass)

      'Get a small area tolerance
      If dAreaTol = 0 Then dAreaTol = dAggTol * dAggTol * 2

      'Create DGD. Otherwise there will be point duplications from different polygons
      'and the user is not aware of it
      Dim sFld As String = "FID"
      Dim sDGD As String
      sDGD = My.Computer.FileSystem.GetTempFileName()

      'This call creates a DGD file from polygon boundaries, get the text file name of the DGD file back
      Dim ETWTool As New WTmoduleClass
      Dim iMaxPtDens As Integer = 1000
      ' The progress display is initialised before the write, which receives iCancel by reference.
      AppState.InitProgress()

      'This is the call to the Mutext, create a DGD file
      If Not ETWTool.ETM_WritePolygonsDGD(pInFeatureClass, sDGD, False, 0, dAggTol / 2, iMaxPtDens, sFld, pDSID, sMessage, iCancel) Then
        ' When the write fails, a message is shown and only the point file is deleted, since
        ' sPolys has not been created yet at this point.
        InputDialogs.ShowMessage(c_pMsgTool002, c_ApName, False)
        My.Computer.FileSystem.DeleteFile(sDGD)
        Return Nothing
      End If

      Dim sPolys As String
      sPolys = My.Computer.FileSystem.GetTempFileName()
      If m_Use_Mutext = True Then
      Else
        Dim sAppFolder As String
        sAppFolder = My.Application.Info.DirectoryPath
        Dim nProcess As New Process
        Dim nProcId As Integer

        nProcess.StartInfo.FileName = m_etgw
        Dim sCentValue As String = ET_FormatDoubleInvariant(ZValue)
        Dim sAggTol As String = ET_FormatDoubleInvariant(dAggTol)

        ' Argument layout: -AggPolys "dgd,polys,density,aggTol" -101 "owner. Both numbers use
        ' invariant formatting.
        nProcess.StartInfo.Arguments = "-AggPolys """ & sDGD & "," & sPolys & "," _
                                       & sCentValue & "," & sAggTol & """ -101 """ & owner.ToString()
        nProcess.Start()
        nProcId = nProcess.Id
        nProcess.WaitForExit()

        Dim iExitCode As Integer = 0
        If nProcess.HasExited Then
          iExitCode = nProcess.ExitCode
        End If
        nProcess.Dispose()

        ' Same exit-code rules as the other tools: a negative value means success with a count,
        ' 1000001 means cancel, and anything else is shown as an error code.
        If iExitCode < 0 Then
          Dim iNoPts As Integer = -iExitCode
          ' dAreaTol reaches the polygon builder here. If the caller passed 0, it was replaced
          ' earlier by twice the square of dAggTol, so dAggTol 5 gives 50.
          newFC = ETWTool.ETM_CreatePolygons(pInFeatureClass, sOutFileName, sPolys, iNoPts, c_pFldID, dAreaTol, pDSID, sMessage, iCancel)
        ElseIf iExitCode = 1000001 Then
          iCancel = -1
        Else
          Dim sTmp As String
          sTmp = c_pMsgErrCode & CStr(iExitCode)
          InputDialogs.ShowMessage(sTmp, c_ApName, False)
        End If
      End If

      If My.Computer.FileSystem.FileExists(sDGD) = True Then
        Try
          My.Computer.FileSystem.DeleteFile(sDGD)
        Catch ex As Exception
        End Try
      End If
      If My.Computer.FileSystem.FileExists(sPolys) = True Then
        Try
          My.Computer.FileSystem.DeleteFile(sPolys)
        Catch ex As Exception
        End Try
      End If
      Return newFC
    Catch ex As Exception
      InputDialogs.ShowMessage(c_pMsgTotalError & ex.Message & GeoHelpers.GetErrorInfo(), c_ApName, False)
      Return Nothing
    Finally
      ' Runs on success and on error alike, releasing the spatial reference and the dataset
      ' interface obtained from the input.
      GeoHelpers.ET_ReleaseCOMObject(pSRef)
      GeoHelpers.ET_ReleaseCOMObject(pGeoDS)
    End Try
  End Function

#End Region

#Region "Create Netwrok(CreateCentelines)"

  ''' <summary>
  ''' Writes polygon boundaries to a temporary file, has the helper compute centerlines with the
  ''' -Centerlines switch using dMin, dMax and sType, then builds sOutFileName from the helper
  ''' output, optionally smoothed. Returns Nothing on any failure, on a cancel or on an exception.
  ''' </summary>
  Function ETE_CreateCenterlines(ByRef pInFeatureClass As IFeatureClass, _
                                ByVal sOutFileName As String, _
                                ByVal dMin As Double, _
                                ByVal dMax As Double, _
                                ByVal sType As String, _
                                ByVal bSmooth As Boolean, _
                                ByRef sMessage As String) As IFeatureClass

    Dim iCancel As Integer
    Dim pApp As IApplication = CType(AppState.MxApplication, IApplication)
    Dim newFC As IFeatureClass = Nothing
    Dim pSRef As ISpatialReference = Nothing
    Dim pGeoDS As IGeoDataset = Nothing
    Try
      Dim owner As Integer
      If pApp Is Nothing Then
        owner = 0
      Else
        owner = pApp.hWnd
      End If
      Dim pDSID As String = c_ptDSID

      pGeoDS = pInFeatureClass
      pSRef = pGeoDS.SpatialReference
      Dim ZValue As Double
      ZValue = GeoHelpers.Get_DefaultPointDensity(pInFeatureClass)

      'Create a DGD. Otherwise there will be point duplications from different polygons
      'and the user are not aware of it
      Dim sFld As String
      ' The same field name is given both to the boundary writer and to ETM_CreateCenterLines.
      sFld = c_pFldID

      'This call creates a DGD file from polygon boundaries, get the text file name of the DGD file back
      Dim ETWTool As New WTmoduleClass
      Dim sDGD As String = My.Computer.FileSystem.GetTempFileName()
      ' The boundary writer receives scaled widths: dMin/10 and dMax/2. With dMin 2 and dMax 20,
      ' the values are 0.2 and 10. The helper itself receives the unscaled dMin and dMax.
      Dim iMaxPtDens As Integer = 300

      'This is the call to the Mutext, create a DGD file
      If Not ETWTool.ETM_WritePolygonsDGD(pInFeatureClass, sDGD, True, dMin / 10, _
                                           dMax / 2, iMaxPtDens, sFld, pDSID, sMessage, iCancel) Then
        ' On write failure the message is shown, the point file is deleted and Nothing is returned
        ' before the second temporary file exists.
        InputDialogs.ShowMessage(c_pMsgTool002, c_ApName, False)
        My.Computer.FileSystem.DeleteFile(sDGD)
        Return Nothing
      End If

      Dim sPolys As String
      sPolys = My.Computer.FileSystem.GetTempFileName()
      Dim dDensity As Double = 0

      If m_Use_Mutext = True Then
      Else
        Dim sAppFolder As String
        sAppFolder = My.Application.Info.DirectoryPath
        Dim nProcess As New Process
        Dim nProcId As Integer

        nProcess.StartInfo.FileName = m_etgw
        Dim sCentValue As String = ET_FormatDoubleInvariant(ZValue)
        Dim sMinWD As String = ET_FormatDoubleInvariant(dMin)
        Dim sMaxWD As String = ET_FormatDoubleInvariant(dMax)

        ' sType is the sixth value inside the quoted argument. Any double quotes are removed from
        ' it so that it cannot close the quoted list early.
        nProcess.StartInfo.Arguments = "-Centerlines """ & sDGD & "," & sPolys & "," _
            & sCentValue & "," & sMinWD & "," & sMaxWD & "," & Replace(sType, """", "") & """ -101 """ & owner.ToString()
        nProcess.Start()
        nProcId = nProcess.Id
        nProcess.WaitForExit()

        Dim iExitCode As Integer = 0
        If nProcess.HasExited Then
          iExitCode = nProcess.ExitCode
        End If
        nProcess.Dispose()

        If iExitCode < 0 Then
          Dim iNoPts As Integer = -iExitCode
          ' dMin and bSmooth are passed on to the line builder together with the count taken from
          ' the negated exit code.
          newFC = ETWTool.ETM_CreateCenterLines(pInFeatureClass, sOutFileName, sPolys, dMin, bSmooth, iNoPts, sFld, pDSID)
        ElseIf iExitCode = 1000001 Then
          iCancel = -1
        Else
          Dim sTmp As String
          sTmp = c_pMsgErrCode & CStr(iExitCode)
          InputDialogs.ShowMessage(sTmp, c_asmTitle, False)
        End If
      End If

      If My.Computer.FileSystem.FileExists(sDGD) = True Then
        Try
          My.Computer.FileSystem.DeleteFile(sDGD)
        Catch ex As Exception
        End Try
      End If

      If My.Computer.FileSystem.FileExists(sPolys) = True Then
        Try
          My.Computer.FileSystem.DeleteFile(sPolys)
        Catch ex As Exception
        End Try
      End If

      Return newFC
    Catch ex As Exception
      InputDialogs.ShowMessage(c_pMsgTotalError & ex.Message & GeoHelpers.GetErrorInfo(), c_asmTitle, False)
      Return Nothing
    Finally
      GeoHelpers.ET_ReleaseCOMObject(pSRef)
      GeoHelpers.ET_ReleaseCOMObject(pGeoDS)
    End Try
  End Function

#End Region

#Region "Build Polygons From Lines"

  ''' <summary>
  ''' Chooses between the two polygon builders and uses the other one as a fallback. When the source
  ''' type is c_ET_ArcNode, arc preprocessing runs first. Otherwise Check_For_Overlap decides, and a
  ''' True result makes line preprocessing run first. Each switch is announced to the user with a
  ''' message.
  ''' </summary>
  Function ETE_BuildPolygons(ByRef pInFeatureClass As IFeatureClass, _
                             ByVal sOutFileName As String, _
                             ByVal bClean As Boolean, _
                             ByVal dTol As Double, _
                             ByRef pPntFC As IFeatureClass, _
                             ByRef sMessage As String) As IFeatureClass

    Dim iReturn As Integer
    Dim pPolyFC As IFeatureClass = Nothing
    Dim iMaxPts As Integer
    Dim sSrcType As String
    Dim bUseP As Boolean
    Dim sTitle As String
    Dim iInfoText As String

    Try
      ' Passed to both builders as their aP argument.
      iMaxPts = 1000
      sTitle = "Overlapping lines"
      sSrcType = GeoHelpers.ET_GetSourceType(pInFeatureClass)
      If sSrcType = c_ET_ArcNode Then
        bUseP = False
      Else
        bUseP = Check_For_Overlap(pInFeatureClass, sTitle)
      End If

      If bUseP = True Then
        iInfoText = "Switch to line preprocessing"
        InputDialogs.ShowMessage(iInfoText, c_ApName, False)
        ' iReturn receives the builder's iCancel by reference. The fallback runs only when no
        ' result was produced and iReturn is not -1, so a cancel in the first builder stops the
        ' second.
        pPolyFC = ETE_BuildPolygonsP(pInFeatureClass, sOutFileName, bClean, dTol, _
                                     pPntFC, iMaxPts, sMessage, iReturn)
        If pPolyFC Is Nothing Then
          If Not (iReturn = -1) Then
            iInfoText = "Switch to Arc preprocessing"
            InputDialogs.ShowMessage(iInfoText, c_ApName, False)
            pPolyFC = ETE_BuildPolygonsN(pInFeatureClass, sOutFileName, bClean, dTol, _
                                          pPntFC, iMaxPts, sMessage, iReturn)
          End If
        End If
      Else
        iInfoText = "Switch to Arc preprocessing"
        InputDialogs.ShowMessage(iInfoText, c_ApName, False)
        ' Same fallback rule as above, in the opposite order: arc preprocessing first, then line
        ' preprocessing unless the first attempt was cancelled.
        pPolyFC = ETE_BuildPolygonsN(pInFeatureClass, sOutFileName, bClean, dTol, _
                                     pPntFC, iMaxPts, sMessage, iReturn)
        If pPolyFC Is Nothing Then
          If Not (iReturn = -1) Then
            iInfoText = "Switch to Line preprocessing"
            InputDialogs.ShowMessage(iInfoText, c_ApName, False)
            pPolyFC = ETE_BuildPolygonsP(pInFeatureClass, sOutFileName, bClean, dTol, _
                                         pPntFC, iMaxPts, sMessage, iReturn)
          End If
        End If
      End If
      Return pPolyFC
    Catch ex As Exception
      iInfoText = c_pMsgTotalError & ex.Message & GeoHelpers.GetErrorInfo()
      InputDialogs.ShowMessage(iInfoText, c_ApName, False)
      Return Nothing
    Finally
      ' Return has already evaluated pPolyFC before this block runs. Clearing the local here does
      ' not change the object the caller receives.
      pPolyFC = Nothing
    End Try
  End Function

#Region "BuildPolygons with Arc Preprocesssing"

  ''' <summary>
  ''' Writes the line coordinates, with optional cleaning at tolerance dTol, to a temporary file. It
  ''' then runs the helper with -PolysFromArcs and builds polygons from the centers file it
  ''' produces. If pntFC is given, point attributes are joined onto the polygons. iCancel is set to
  ''' -1 when the helper reports a cancel, which ETE_BuildPolygons uses to stop its fallback.
  ''' </summary>
  Function ETE_BuildPolygonsN(ByRef pInFeatureClass As IFeatureClass, _
                              ByVal sOutFileName As String, _
                              ByVal bClean As Boolean, _
                              ByVal dTol As Double, _
                              ByRef pntFC As IFeatureClass, _
                              ByVal aP As Integer, _
                              ByRef sMessage As String, _
                              ByRef iCancel As Integer) As IFeatureClass

    Dim pApp As IApplication = CType(AppState.MxApplication, IApplication)
    Dim polyFC As IFeatureClass = Nothing
    Dim pSRef As ISpatialReference = Nothing
    Try
      Dim owner As Integer
      If pApp Is Nothing Then
        owner = 0
      Else
        owner = pApp.hWnd
      End If

      Dim pntOwner As String = c_pntFCOwner
      ' sDat receives the written coordinates. sCentersDGD receives the helper output that the
      ' polygon builder reads.
      Dim sDat As String = My.Computer.FileSystem.GetTempFileName()
      Dim sCentersDGD As String = My.Computer.FileSystem.GetTempFileName()
      Dim sFld As String
      sFld = c_pFldID

      Dim ETWTool As New WTmoduleClass
      Dim bOK As Boolean
      AppState.InitProgress()

      'This is the call to the MuText
      bOK = ETWTool.ETM_WritePolyCoords(pInFeatureClass, sDat, bClean, dTol, c_pFldID, _
                                         pSRef, 0, 0, aP, sFld, pntOwner, sMessage, iCancel)
      ' A null spatial reference, two zeros and the point-count limit aP accompany the write. Only
      ' a True result leads on to the helper.
      If bOK Then
        If m_Use_Mutext = True Then
        Else
          Dim sAppFolder As String
          sAppFolder = My.Application.Info.DirectoryPath
          Dim nProcess As New Process
          Dim nProcId As Integer
          Dim sDensity As String
          Dim sDGD As String
          sDensity = ET_FormatDoubleInvariant(dTol)

          ' Three values go into the quoted argument: input file, output file and dTol in
          ' invariant form. For example: "a.tmp,b.tmp,0.01".
          sDGD = sDat + "," + sCentersDGD + "," + sDensity
          nProcess.StartInfo.FileName = m_etgw
          nProcess.StartInfo.Arguments = "-PolysFromArcs """ + sDGD _
            + """ -101 """ + owner.ToString()
          nProcess.Start()
          nProcId = nProcess.Id
          nProcess.WaitForExit()

          Dim iExitCode As Integer = 0
          If nProcess.HasExited = True Then
            iExitCode = nProcess.ExitCode
          End If
          nProcess.Dispose()

          If iExitCode < 0 Then
            Dim iNoPts As Integer = -iExitCode
            ' Without a point feature class, polygons are written straight to sOutFileName using
            ' the c_pntFCOwner target.
            If pntFC Is Nothing Then
              polyFC = ETWTool.ETM_CreatePolygons(pInFeatureClass, sOutFileName, sCentersDGD, iNoPts, c_pntFCOwner, 0, pntOwner, sMessage, iCancel)
            Else
              Dim pFeatCl As IFeatureClass = Nothing
              ' With points, the polygons are first built with the c_pntFeaturesFCOwner target as
              ' an intermediate class for the join.
              pFeatCl = ETWTool.ETM_CreatePolygons(pInFeatureClass, sOutFileName, sCentersDGD, iNoPts, c_pntFeaturesFCOwner, 0, pntOwner, sMessage, iCancel)
              If Not (pFeatCl Is Nothing) Then
                Dim pSpJoin As New WGTEGeneralFRClass
                ' Joins the points onto the polygons by c_POLY_FID and reorders the fields on that
                ' key. The intermediate class is released only when the join produced a result.
                polyFC = pSpJoin.ET_SpatialJoin2(pFeatCl, pntFC, sOutFileName, c_POLY_FID, True, 0, sMessage, "", "", "")
                If Not polyFC Is Nothing Then
                  FieldsReorder(polyFC, c_POLY_FID)
                  WorkspaceHelpers.ReleaseFeatureClass(pFeatCl)
                Else
                  Dim sTarget As String
                  sTarget = c_pntFeaturesFCOwner
                  InputDialogs.ShowMessage("The spatial join failed. The polygons are exported without the point attributes.", c_ApName, False)
                  ' When the join fails, the intermediate polygons are exported to sOutFileName
                  ' without the point attributes, and that export becomes the result.
                  polyFC = ETWTool.ETM_ExportFC(pFeatCl, sOutFileName, sFld, sTarget, c_pntFCOwner)
                End If
              End If
            End If
          ElseIf iExitCode = 1000001 Then
            iCancel = -1
          Else
            Dim sTmp As String
            sTmp = c_pMsgErrCode & CStr(iExitCode)
            InputDialogs.ShowMessage(sTmp, c_ApName, False)
          End If
        End If
      Else
        ' Shown when the coordinate write returned False. No helper runs and Nothing is returned.
        InputDialogs.ShowMessage(c_pMsgTool002, c_ApName, False)
      End If

      If My.Computer.FileSystem.FileExists(sDat) = True Then
        Try
          My.Computer.FileSystem.DeleteFile(sDat)
        Catch ex As Exception
        End Try
      End If

      If My.Computer.FileSystem.FileExists(sCentersDGD) = True Then
        Try
          My.Computer.FileSystem.DeleteFile(sCentersDGD)
        Catch ex As Exception
        End Try
      End If

      Return polyFC

    Catch ex As Exception
      InputDialogs.ShowMessage(c_pMsgTotalError & ex.Message & GeoHelpers.GetErrorInfo(), c_ApName, False)
      Return Nothing
    End Try
  End Function

#End Region

#Region "Build Polygons with Line Preprocessing"

  ''' <summary>
  ''' Same flow as ETE_BuildPolygonsN, except that the write step is ETM_WritePolyArcCoords, which
  ''' also receives sOutFileName. The helper gets only the two file paths, with no tolerance.
  ''' </summary>
  Function ETE_BuildPolygonsP(ByRef pInFeatureClass As IFeatureClass, _
                              ByVal sOutFileName As String, _
                              ByVal bClean As Boolean, _
                              ByVal dTol As Double, _
                              ByVal pntFC As IFeatureClass, _
                              ByVal aP As Integer, _
                              ByRef sMessage As String, _
                              ByRef iCancel As Integer) As IFeatureClass

    Dim pApp As IApplication = CType(AppState.MxApplication, IApplication)
    Dim polyFC As IFeatureClass = Nothing
    Try
      Dim owner As Integer
      If pApp Is Nothing Then
        owner = 0
      Else
        owner = pApp.hWnd
      End If

      'pInFeatureClass is an open FC -> no duplication copy
      'However a boolean check must be done
      'in case of a busy FC geometry

      Dim pntOwner As String = c_pntFCOwner
      Dim ETWTool As New WTmoduleClass
      Dim sDat As String = My.Computer.FileSystem.GetTempFileName()
      Dim bOK As Boolean

      Dim sCentersDGD As String = My.Computer.FileSystem.GetTempFileName()
      AppState.InitProgress()

      'This is the call to the MuText
      bOK = ETWTool.ETM_WritePolyArcCoords(pInFeatureClass, sOutFileName, sDat, bClean, dTol, aP, _
                                           pntOwner, sMessage, iCancel)
      ' The helper runs only when the arc write succeeded. Otherwise the message below is shown
      ' and Nothing is returned.
      If bOK Then
        Dim sCentersAndArcsDGD As String

        If m_Use_Mutext = True Then
        Else
          Dim sAppFolder As String
          sAppFolder = My.Application.Info.DirectoryPath
          Dim nProcess As New Process
          Dim nProcId As Integer
          ' Only two values are passed here, the input and output files. dTol was already applied
          ' during the write.
          sCentersAndArcsDGD = sDat + "," + sCentersDGD

          nProcess.StartInfo.FileName = m_etgw
          nProcess.StartInfo.Arguments = "-PolysFromArcs """ + sCentersAndArcsDGD _
                                          + """ -101 """ + owner.ToString()
          nProcess.Start()
          nProcId = nProcess.Id
          nProcess.WaitForExit()

          Dim iExitCode As Integer = 0
          If nProcess.HasExited = True Then
            iExitCode = nProcess.ExitCode
          End If
          nProcess.Dispose()

          If iExitCode < 0 Then
            If pntFC Is Nothing Then
              ' The count in the negative exit code is not used here. ETM_CreatePolygonsWithArcs
              ' reads the centers file without it.
              polyFC = ETWTool.ETM_CreatePolygonsWithArcs(pInFeatureClass, sOutFileName, sCentersDGD, c_pntFCOwner, pntOwner, sMessage, iCancel)
            Else
              Dim pFeatCl As IFeatureClass = Nothing
              pFeatCl = ETWTool.ETM_CreatePolygonsWithArcs(pInFeatureClass, sOutFileName, sCentersDGD, c_pntFeaturesFCOwner, pntOwner, sMessage, iCancel)
              If Not (pFeatCl Is Nothing) Then
                Dim pSpJoin As New WGTEGeneralFRClass
                ' Same join and export fallback as in ETE_BuildPolygonsN: on success the
                ' intermediate class is released, on failure it is exported without point
                ' attributes.
                polyFC = pSpJoin.ET_SpatialJoin2(pFeatCl, pntFC, sOutFileName, c_POLY_FID, True, 0, sMessage, "", "", "")
                If Not polyFC Is Nothing Then
                  FieldsReorder(polyFC, c_POLY_FID)
                  WorkspaceHelpers.ReleaseFeatureClass(pFeatCl)
                Else
                  Dim sFld As String
                  sFld = c_pFldID
                  Dim sTarget As String
                  sTarget = c_pntFeaturesFCOwner
                  InputDialogs.ShowMessage("The spatial join failed. The polygons are exported without the point attributes.", c_ApName, False)
                  polyFC = ETWTool.ETM_ExportFC(pFeatCl, sOutFileName, sFld, sTarget, c_pntFCOwner)
                End If
              End If
            End If
          ElseIf iExitCode = 1000001 Then
            iCancel = -1
          Else
            Dim sTmp As String
            sTmp = c_pMsgErrCode & CStr(iExitCode)
            InputDialogs.ShowMessage(sTmp, c_ApName, False)
          End If
        End If
      Else
        InputDialogs.ShowMessage(c_pMsgTool002, c_ApName, False)
      End If

      If My.Computer.FileSystem.FileExists(sDat) = True Then
        Try
          My.Computer.FileSystem.DeleteFile(sDat)
        Catch ex As Exception
        End Try
      End If

      If My.Computer.FileSystem.FileExists(sCentersDGD) = True Then
        Try
          My.Computer.FileSystem.DeleteFile(sCentersDGD)
        Catch ex As Exception
        End Try
      End If

      Return polyFC
    Catch ex As Exception
      InputDialogs.ShowMessage(c_pMsgTotalError & ex.Message & GeoHelpers.GetErrorInfo(), c_ApName, False)
      Return Nothing
    End Try
  End Function

#End Region

#Region "Clean Gaps"

  ''' <summary>
  ''' Preprocesses the input into the output feature class and a temporary boundary file. It runs
  ''' the helper with -Gaps and dFuzzy, then appends the gap polygons the helper writes to that same
  ''' output class. The output is returned only when bOk ends True.
  ''' </summary>
  Function ETE_CleanGaps(ByRef pInFeatureClass As IFeatureClass, _
                         ByVal sOutFileName As String, _
                         ByVal dFuzzy As Double, _
                         ByRef sMessage As String) As IFeatureClass

    Dim pApp As IApplication = CType(AppState.MxApplication, IApplication)
    Dim pOutputFC As IFeatureClass = Nothing
    Dim iCancel As Integer = 0
    Dim bOk As Boolean = False
    Try
      Dim owner As Integer
      If pApp Is Nothing Then
        owner = 0
      Else
        owner = pApp.hWnd
      End If

      Dim sPntOwner As String = c_pntFCOwner

      'Create a DGD. Otherwise there will be point duplications from different polygons
      'and the user are not aware of it
      Dim sDatDGD As String = My.Computer.FileSystem.GetTempFileName()
      Dim sDat As String = My.Computer.FileSystem.GetTempFileName()
      Dim sGapsDat As String = c_ET_CleanGapsJoin

      'This call creates a text file from polygon boundaries, 
      'it also creates a DGD file from polygon boundaries, 
      'get the text file name of the DGD file back
      Dim ETWTool As New WTmoduleClass
      Dim iMaxPtDens As Integer = 1000

      'This is the call to the MuText
      pOutputFC = ETWTool.ETM_PreProcessGaps(pInFeatureClass, sOutFileName, sDatDGD, dFuzzy, iMaxPtDens, sPntOwner, sMessage, iCancel)
      ' The output class already exists once preprocessing returns it. The helper result is only
      ' appended to it, never used to create it.
      If Not pOutputFC Is Nothing Then
        If m_Use_Mutext = True Then
        Else
          Dim sAppFolder As String = My.Application.Info.DirectoryPath
          Dim nProcess As New Process
          Dim sArg As String = ET_FormatDoubleInvariant(dFuzzy)
          ' Three values go into the quoted argument: the preprocessed boundary file, the file for
          ' the gap polygons, and dFuzzy formatted invariantly.
          Dim sDGD As String = sDatDGD + "," + sDat + "," + sArg
          nProcess.StartInfo.FileName = m_etgw
          nProcess.StartInfo.Arguments = "-Gaps """ + sDGD + """ -101 """ _
                                           + owner.ToString()
          nProcess.Start()
          Dim nProcId As Integer = nProcess.Id
          nProcess.WaitForExit()

          ' Without an initializer, iExitCode starts at 0. A process that does not report as
          ' exited is therefore handled like the no-hole case below.
          Dim iExitCode As Integer
          If nProcess.HasExited = True Then
            iExitCode = nProcess.ExitCode
          End If
          nProcess.Dispose()

          If iExitCode < 0 Then
            ' bOk takes the append result, so a failed append makes the function return Nothing
            ' even though the output class was created.
            bOk = ETWTool.ETM_AppendGapPolygons(pOutputFC, sDat, sPntOwner, sMessage, iCancel)
          ElseIf iExitCode = 1000001 Then
            iCancel = -1
            bOk = False
            ETWTool.DoNothing()
          ElseIf iExitCode = 0 Then
            ' Exit code 0 means no gaps were found. The preprocessed output is returned as it is,
            ' with bOk True.
            Dim sTitle As String = c_asmTitle
            Dim sInfo As String = "No hole to fill"
            InputDialogs.ShowMessage(sInfo, sTitle, False)
            ETWTool.DoNothing()
            bOk = True
          Else
            Dim sTmp As String
            sTmp = c_pMsgErrCode & CStr(iExitCode)
            InputDialogs.ShowMessage(sTmp, c_asmTitle, False)
            ETWTool.DoNothing()
            bOk = False
          End If
        End If
      Else
        ' A message from preprocessing is preferred. When it is empty, the generic c_pMsgTool002
        ' text is shown instead.
        If Not (sMessage = String.Empty) Then
          InputDialogs.ShowMessage(sMessage, c_asmTitle, False)
        Else
          InputDialogs.ShowMessage(c_pMsgTool002, c_asmTitle, False)
        End If
      End If

      If My.Computer.FileSystem.FileExists(sDatDGD) = True Then
        Try
          My.Computer.FileSystem.DeleteFile(sDatDGD)
        Catch ex As Exception
        End Try
      End If

      If My.Computer.FileSystem.FileExists(sDat) = True Then
        Try
          My.Computer.FileSystem.DeleteFile(sDat)
        Catch ex As Exception
        End Try
      End If

      ' Every non-success branch above leaves bOk False, so the caller receives Nothing even when
      ' the output class exists.
      If bOk = True Then
        Return pOutputFC
      Else
        Return Nothing
      End If

    Catch ex As Exception
      InputDialogs.ShowMessage(c_pMsgTotalError & ex.Message & GeoHelpers.GetErrorInfo(), c_asmTitle, False)
      Return Nothing
    End Try
  End Function

#End Region

#End Region

#End Region


#Region "Helpers"

  ''' <summary>
  ''' Formats a double with the invariant culture so that the helper arguments always use a point as
  ''' the decimal separator. For example, 1234.5 becomes "1234.5" whatever the current culture. On
  ''' an exception it returns an empty string, which leaves an empty slot in the comma-separated
  ''' argument list.
  ''' </summary>
  Function ET_FormatDoubleInvariant(ByVal pDbl As Double) As String
    Dim sTmp As String
    Dim iFmt As IFormatProvider = System.Globalization.CultureInfo.InvariantCulture
    Try
      sTmp = pDbl.ToString(iFmt)
      Return sTmp
    Catch ex As Exception
      Return String.Empty
    End Try
  End Function

#End Region


End Module
End Namespace
