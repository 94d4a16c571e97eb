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
      Implements ICommand
      Protected m_category As String
      Protected m_caption As String
      Protected m_message As String
      Protected m_toolTip As String
      Protected m_name As String
      Protected m_enabled As Boolean = True
      Protected m_bitmap As System.Drawing.Bitmap
      Protected m_checked As Boolean
      Protected m_helpFile As String
      Protected m_helpID As Integer
      Public MustOverride Sub OnCreate(hook As Object) Implements ICommand.OnCreate
      Public MustOverride Sub OnClick() Implements ICommand.OnClick
      Public Overridable ReadOnly Property Enabled As Boolean Implements ICommand.Enabled
        Get
          Return m_enabled
        End Get
      End Property

      ''' <summary>The handle of m_bitmap, 0 without one.</summary>
      Public Overridable ReadOnly Property Bitmap As Integer Implements ICommand.Bitmap
        Get
          If m_bitmap Is Nothing Then Return 0
          Return m_bitmap.GetHbitmap().ToInt32()
        End Get
      End Property

      Public Overridable ReadOnly Property Caption As String Implements ICommand.Caption
        Get
          Return m_caption
        End Get
      End Property

      Public Overridable ReadOnly Property Category As String Implements ICommand.Category
        Get
          Return m_category
        End Get
      End Property

      Public Overridable ReadOnly Property Checked As Boolean Implements ICommand.Checked
        Get
          Return m_checked
        End Get
      End Property

      Public Overridable ReadOnly Property HelpContextID As Integer Implements ICommand.HelpContextID
        Get
          Return m_helpID
        End Get
      End Property

      Public Overridable ReadOnly Property HelpFile As String Implements ICommand.HelpFile
        Get
          Return m_helpFile
        End Get
      End Property

      Public Overridable ReadOnly Property Message As String Implements ICommand.Message
        Get
          Return m_message
        End Get
      End Property

      Public Overridable ReadOnly Property Name As String Implements ICommand.Name
        Get
          Return m_name
        End Get
      End Property

      Public Overridable ReadOnly Property Tooltip As String Implements ICommand.Tooltip
        Get
          Return m_toolTip
        End Get
      End Property
    End Class

    ''' <summary>The items (ProgIds) of a menu or toolbar and where groups start.</summary>
    Friend Class CommandBarItems
      Private ReadOnly m_items As New List(Of ItemDef)
      Private m_beginGroup As Boolean

      Public Sub AddItem(itemID As String)
        m_items.Add(New ItemDef With {.ID = itemID, .Group = m_beginGroup})
        m_beginGroup = False
      End Sub

      ''' <summary>The next item added starts a group.</summary>
      Public Sub BeginGroup()
        m_beginGroup = True
      End Sub

      Public ReadOnly Property Count As Integer
        Get
          Return m_items.Count
        End Get
      End Property

      Public Sub GetItemInfo(pos As Integer, itemDef As IItemDef)
        itemDef.ID = m_items(pos).ID
        itemDef.Group = m_items(pos).Group
        ' SubType is never set in this stub, because AddItem takes only an ID, so every item
        ' reports the default 0 here; the ADF toolbar and menu base classes can also be given a
        ' subtype with an item.
        itemDef.SubType = m_items(pos).SubType
      End Sub
    End Class

    Public MustInherit Class BaseToolbar
      Implements IToolBarDef
      Private ReadOnly m_items As New CommandBarItems()
      Protected Sub AddItem(itemID As String)
        m_items.AddItem(itemID)
      End Sub
      Protected Sub BeginGroup()
        m_items.BeginGroup()
      End Sub
      Public MustOverride ReadOnly Property Caption As String Implements IToolBarDef.Caption
      Public MustOverride ReadOnly Property Name As String Implements IToolBarDef.Name
      Public ReadOnly Property ItemCount As Integer Implements IToolBarDef.ItemCount
        Get
          Return m_items.Count
        End Get
      End Property
      Public Sub GetItemInfo(pos As Integer, itemDef As IItemDef) Implements IToolBarDef.GetItemInfo
        m_items.GetItemInfo(pos, itemDef)
      End Sub
    End Class

    Public MustInherit Class BaseMenu
      Implements IMenuDef
      Private ReadOnly m_items As New CommandBarItems()
      Protected Sub AddItem(itemID As String)
        m_items.AddItem(itemID)
      End Sub
      Protected Sub BeginGroup()
        m_items.BeginGroup()
      End Sub
      Public MustOverride ReadOnly Property Caption As String Implements IMenuDef.Caption
      Public MustOverride ReadOnly Property Name As String Implements IMenuDef.Name
      Public ReadOnly Property ItemCount As Integer Implements IMenuDef.ItemCount
        Get
          Return m_items.Count
        End Get
      End Property
      Public Sub GetItemInfo(pos As Integer, itemDef As IItemDef) Implements IMenuDef.GetItemInfo
        m_items.GetItemInfo(pos, itemDef)
      End Sub
    End Class

End Namespace
