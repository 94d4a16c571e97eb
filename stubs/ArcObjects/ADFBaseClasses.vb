' Stand-in for ESRI ArcObjects (ESRI.ArcGIS.ADF.BaseClasses): the types and members that the add-in calls, not ArcObjects itself.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing

Namespace ESRI.ArcGIS.ADF.BaseClasses

    Public MustInherit Class BaseCommand
      Protected m_category As String
      Protected m_caption As String
      Protected m_message As String
      Protected m_toolTip As String
      Protected m_name As String
      Protected m_enabled As Boolean = True
      Protected m_bitmap As System.Drawing.Bitmap
      Public MustOverride Sub OnCreate(hook As Object)
      Public MustOverride Sub OnClick()
      Public Overridable ReadOnly Property Enabled As Boolean
        Get
          Return m_enabled
        End Get
      End Property
    End Class

    Public MustInherit Class BaseToolbar
      Protected Sub AddItem(itemID As String)
      End Sub
      Protected Sub BeginGroup()
      End Sub
      Public MustOverride ReadOnly Property Caption As String
      Public MustOverride ReadOnly Property Name As String
    End Class

    Public MustInherit Class BaseMenu
      Protected Sub AddItem(itemID As String)
      End Sub
      Protected Sub BeginGroup()
      End Sub
      Public MustOverride ReadOnly Property Caption As String
      Public MustOverride ReadOnly Property Name As String
    End Class

End Namespace
