' Stand-in for ESRI ArcObjects (ESRI.ArcGIS.SystemUI): the types and members that the add-in calls, not ArcObjects itself.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing

Namespace ESRI.ArcGIS.SystemUI

    Public Enum esriCmdBarType
        esriCmdBarTypeToolbar = 0
        esriCmdBarTypeMenu = 1
        esriCmdBarTypeShortcutMenu = 2
    End Enum

    ''' <summary>
    ''' This interface declares no members here, unlike ArcObjects' ICompletionNotify, whose
    ''' SetComplete method lets a tool control report that it has finished.
    ''' </summary>
    Public Interface ICompletionNotify
    End Interface

    Public Interface IToolControl
        ReadOnly Property hWnd As Integer
        Function OnDrop(barType As esriCmdBarType) As Boolean
        Sub OnFocus(complete As ICompletionNotify)
    End Interface

    Public Interface ICommand
        ReadOnly Property Bitmap As Integer
        ReadOnly Property Caption As String
        ReadOnly Property Category As String
        ReadOnly Property Checked As Boolean
        ReadOnly Property Enabled As Boolean
        ReadOnly Property HelpContextID As Integer
        ReadOnly Property HelpFile As String
        ReadOnly Property Message As String
        ReadOnly Property Name As String
        ReadOnly Property Tooltip As String
        Sub OnClick()
        Sub OnCreate(hook As Object)
    End Interface

    Public Interface IItemDef
        Property ID As String
        Property Group As Boolean
        Property SubType As Integer
    End Interface

    Public Interface IMenuDef
        ReadOnly Property Caption As String
        ReadOnly Property Name As String
        ReadOnly Property ItemCount As Integer
        Sub GetItemInfo(pos As Integer, itemDef As IItemDef)
    End Interface

    Public Interface IToolBarDef
        ReadOnly Property Caption As String
        ReadOnly Property Name As String
        ReadOnly Property ItemCount As Integer
        Sub GetItemInfo(pos As Integer, itemDef As IItemDef)
    End Interface

    ''' <summary>One item of a menu or toolbar, as the host asks for it.</summary>
    Public Class ItemDef
        Implements IItemDef

        Public Property ID As String Implements IItemDef.ID
        Public Property Group As Boolean Implements IItemDef.Group
        Public Property SubType As Integer Implements IItemDef.SubType
    End Class

End Namespace
