' Stand-in for ESRI ArcObjects (ESRI.ArcGIS.Geodatabase, geoprocessing values, messages and data elements): the types and members that the add-in calls, not ArcObjects itself.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Namespace ESRI.ArcGIS.Geodatabase

    Public Interface IGPValue
        Function IsEmpty() As Boolean
        Function GetAsText() As String
    End Interface

    Public Interface IGPVariable
    End Interface

    Public Interface IGPDataType
    End Interface

    Public Interface IGPDomain
    End Interface

    Public Interface IGPMessage
    End Interface

    Public Interface IGPMessages
        Function GetMessage(Index As Integer) As IGPMessage
        Sub AddError(errorCode As Integer, Text As String)
        Sub AddWarning(Text As String)
        Sub ReplaceError(Index As Integer, errorCode As Integer, Text As String)
        Sub ReplaceWarning(Index As Integer, Text As String)
    End Interface

    Public Interface IDataElement
    End Interface

    Public Interface IDEBrowseOptions
    End Interface

    Public Interface IDETable
        Property Fields As IFields
    End Interface

    Public Interface IDEFeatureClass
        Property ShapeType As ESRI.ArcGIS.Geometry.esriGeometryType
        Property HasZ As Boolean
        Property HasM As Boolean
    End Interface

    Partial Public Class GPMessages
        Implements Global.ESRI.ArcGIS.Geodatabase.IGPMessages

        Public Function GetMessage(Index As Integer) As IGPMessage Implements Global.ESRI.ArcGIS.Geodatabase.IGPMessages.GetMessage
            Throw New NotImplementedException()
        End Function

        Public Sub AddError(errorCode As Integer, Text As String) Implements Global.ESRI.ArcGIS.Geodatabase.IGPMessages.AddError
            Throw New NotImplementedException()
        End Sub

        Public Sub AddWarning(Text As String) Implements Global.ESRI.ArcGIS.Geodatabase.IGPMessages.AddWarning
            Throw New NotImplementedException()
        End Sub

        Public Sub ReplaceError(Index As Integer, errorCode As Integer, Text As String) Implements Global.ESRI.ArcGIS.Geodatabase.IGPMessages.ReplaceError
            Throw New NotImplementedException()
        End Sub

        Public Sub ReplaceWarning(Index As Integer, Text As String) Implements Global.ESRI.ArcGIS.Geodatabase.IGPMessages.ReplaceWarning
            Throw New NotImplementedException()
        End Sub

    End Class

    Public Class GPMessagesClass
        Inherits GPMessages
    End Class

    Partial Public Class FieldType
        Implements Global.ESRI.ArcGIS.Geodatabase.IGPDataType

    End Class

    Public Class FieldTypeClass
        Inherits FieldType
    End Class

    Partial Public Class DEFeatureClassType
        Implements Global.ESRI.ArcGIS.Geodatabase.IGPDataType

    End Class

    Public Class DEFeatureClassTypeClass
        Inherits DEFeatureClassType
    End Class

    Partial Public Class DEFeatureClass
        Implements Global.ESRI.ArcGIS.Geodatabase.IDEFeatureClass, Global.ESRI.ArcGIS.Geodatabase.IDETable, Global.ESRI.ArcGIS.Geodatabase.IDataElement, Global.ESRI.ArcGIS.Geodatabase.IGPValue, Global.ESRI.ArcGIS.esriSystem.IClone

        Public Property ShapeType As ESRI.ArcGIS.Geometry.esriGeometryType Implements Global.ESRI.ArcGIS.Geodatabase.IDEFeatureClass.ShapeType
            Get
                Throw New NotImplementedException()
            End Get
            Set(value As ESRI.ArcGIS.Geometry.esriGeometryType)
                Throw New NotImplementedException()
            End Set
        End Property

        Public Property HasZ As Boolean Implements Global.ESRI.ArcGIS.Geodatabase.IDEFeatureClass.HasZ
            Get
                Throw New NotImplementedException()
            End Get
            Set(value As Boolean)
                Throw New NotImplementedException()
            End Set
        End Property

        Public Property HasM As Boolean Implements Global.ESRI.ArcGIS.Geodatabase.IDEFeatureClass.HasM
            Get
                Throw New NotImplementedException()
            End Get
            Set(value As Boolean)
                Throw New NotImplementedException()
            End Set
        End Property

        Public Property Fields As IFields Implements Global.ESRI.ArcGIS.Geodatabase.IDETable.Fields
            Get
                Throw New NotImplementedException()
            End Get
            Set(value As IFields)
                Throw New NotImplementedException()
            End Set
        End Property

        Public Function IsEmpty() As Boolean Implements Global.ESRI.ArcGIS.Geodatabase.IGPValue.IsEmpty
            Throw New NotImplementedException()
        End Function

        Public Function GetAsText() As String Implements Global.ESRI.ArcGIS.Geodatabase.IGPValue.GetAsText
            Throw New NotImplementedException()
        End Function

        Public Function Clone() As IClone Implements Global.ESRI.ArcGIS.esriSystem.IClone.Clone
            Throw New NotImplementedException()
        End Function

    End Class

    Public Class DEFeatureClassClass
        Inherits DEFeatureClass
    End Class

    Partial Public Class DEWorkspaceType
        Implements Global.ESRI.ArcGIS.Geodatabase.IGPDataType

    End Class

    Public Class DEWorkspaceTypeClass
        Inherits DEWorkspaceType
    End Class

    Partial Public Class DEWorkspace
        Implements Global.ESRI.ArcGIS.Geodatabase.IDataElement, Global.ESRI.ArcGIS.Geodatabase.IGPValue, Global.ESRI.ArcGIS.esriSystem.IClone

        Public Function IsEmpty() As Boolean Implements Global.ESRI.ArcGIS.Geodatabase.IGPValue.IsEmpty
            Throw New NotImplementedException()
        End Function

        Public Function GetAsText() As String Implements Global.ESRI.ArcGIS.Geodatabase.IGPValue.GetAsText
            Throw New NotImplementedException()
        End Function

        Public Function Clone() As IClone Implements Global.ESRI.ArcGIS.esriSystem.IClone.Clone
            Throw New NotImplementedException()
        End Function

    End Class

    Public Class DEWorkspaceClass
        Inherits DEWorkspace
    End Class

    Partial Public Class DEBrowseOptions
        Implements Global.ESRI.ArcGIS.Geodatabase.IDEBrowseOptions

    End Class

    Public Class DEBrowseOptionsClass
        Inherits DEBrowseOptions
    End Class

End Namespace
