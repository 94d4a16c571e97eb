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

    Public Enum esriGPMessageType
        esriGPMessageTypeInformative = 0
        esriGPMessageTypeWarning = 50
        esriGPMessageTypeError = 100
    End Enum

    Public Enum esriGPMessageSeverity
        esriGPMessageSeverityInformative = 0
        esriGPMessageSeverityWarning = 1
        esriGPMessageSeverityError = 2
    End Enum

    Public Interface IGPValue
        Function IsEmpty() As Boolean
        Function GetAsText() As String
        Function SetAsText(text As String) As IGPMessage
        Sub Empty()
    End Interface

    Public Interface IGPVariable
        Property Value As IGPValue
    End Interface

    Public Interface IGPDataType
    End Interface

    Public Interface IGPDomain
    End Interface

    Public Interface IGPMessage
        Property Type As esriGPMessageType
        Property ErrorCode As Integer
        Property Description As String
        Function IsError() As Boolean
        Function IsWarning() As Boolean
    End Interface

    Public Interface IGPMessages
        ReadOnly Property Count As Integer
        ReadOnly Property MaxSeverity As esriGPMessageSeverity
        Function GetMessage(Index As Integer) As IGPMessage
        Sub AddError(errorCode As Integer, Text As String)
        Sub AddWarning(Text As String)
        Sub AddMessage(Text As String)
        Sub ReplaceError(Index As Integer, errorCode As Integer, Text As String)
        Sub ReplaceWarning(Index As Integer, Text As String)
    End Interface

    Public Interface IDataElement
        Property CatalogPath As String
        ReadOnly Property Name As String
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
        Property ShapeFieldName As String
    End Interface

    ''' <summary>Base of the stand-in's values that keep their value as text.</summary>
    Public MustInherit Class GPTextValue
        Implements IGPValue

        ''' <summary>The value as text; "" when empty.</summary>
        Protected valueText As String = ""

        Public Function IsEmpty() As Boolean Implements IGPValue.IsEmpty
            Return valueText = ""
        End Function

        Public Function GetAsText() As String Implements IGPValue.GetAsText
            Return valueText
        End Function

        ''' <summary>Takes the text as the value; an error message (value unchanged) when the text does not fit.</summary>
        Public Overridable Function SetAsText(text As String) As IGPMessage Implements IGPValue.SetAsText
            ' In this stub every text is accepted, with Nothing stored as empty, and the method
            ' always returns a new GPMessage whose Type defaults to informative with error code 0,
            ' so callers that check IsError never see a rejected value; the real ArcObjects
            ' SetAsText reports an error message when the text cannot be parsed as the value.
            valueText = If(text, "")
            Return New GPMessage
        End Function

        Public Sub Empty() Implements IGPValue.Empty
            valueText = ""
        End Sub

    End Class

    ''' <summary>One geoprocessing message.</summary>
    Partial Public Class GPMessage
        Implements IGPMessage

        Public Property Type As esriGPMessageType Implements IGPMessage.Type
        Public Property ErrorCode As Integer Implements IGPMessage.ErrorCode
        Public Property Description As String = "" Implements IGPMessage.Description

        Public Function IsError() As Boolean Implements IGPMessage.IsError
            Return Type = esriGPMessageType.esriGPMessageTypeError
        End Function

        Public Function IsWarning() As Boolean Implements IGPMessage.IsWarning
            Return Type = esriGPMessageType.esriGPMessageTypeWarning
        End Function

    End Class

    Public Class GPMessageClass
        Inherits GPMessage
    End Class

    ''' <summary>An ordered list of geoprocessing messages.</summary>
    Partial Public Class GPMessages
        Implements Global.ESRI.ArcGIS.Geodatabase.IGPMessages

        Private ReadOnly items As New List(Of IGPMessage)

        Public ReadOnly Property Count As Integer Implements IGPMessages.Count
            Get
                Return items.Count
            End Get
        End Property

        ''' <summary>Error when any message is an error, else warning when any is a warning.</summary>
        Public ReadOnly Property MaxSeverity As esriGPMessageSeverity Implements IGPMessages.MaxSeverity
            Get
                If items.Exists(Function(m) m.IsError()) Then Return esriGPMessageSeverity.esriGPMessageSeverityError
                If items.Exists(Function(m) m.IsWarning()) Then Return esriGPMessageSeverity.esriGPMessageSeverityWarning
                Return esriGPMessageSeverity.esriGPMessageSeverityInformative
            End Get
        End Property

        Public Function GetMessage(Index As Integer) As IGPMessage Implements Global.ESRI.ArcGIS.Geodatabase.IGPMessages.GetMessage
            Return items(Index)
        End Function

        Public Sub AddError(errorCode As Integer, Text As String) Implements Global.ESRI.ArcGIS.Geodatabase.IGPMessages.AddError
            items.Add(NewMessage(esriGPMessageType.esriGPMessageTypeError, errorCode, Text))
        End Sub

        Public Sub AddWarning(Text As String) Implements Global.ESRI.ArcGIS.Geodatabase.IGPMessages.AddWarning
            items.Add(NewMessage(esriGPMessageType.esriGPMessageTypeWarning, 0, Text))
        End Sub

        Public Sub AddMessage(Text As String) Implements IGPMessages.AddMessage
            items.Add(NewMessage(esriGPMessageType.esriGPMessageTypeInformative, 0, Text))
        End Sub

        Public Sub ReplaceError(Index As Integer, errorCode As Integer, Text As String) Implements Global.ESRI.ArcGIS.Geodatabase.IGPMessages.ReplaceError
            items(Index) = NewMessage(esriGPMessageType.esriGPMessageTypeError, errorCode, Text)
        End Sub

        Public Sub ReplaceWarning(Index As Integer, Text As String) Implements Global.ESRI.ArcGIS.Geodatabase.IGPMessages.ReplaceWarning
            items(Index) = NewMessage(esriGPMessageType.esriGPMessageTypeWarning, 0, Text)
        End Sub

        Private Shared Function NewMessage(type As esriGPMessageType, errorCode As Integer, text As String) As IGPMessage
            Return New GPMessage With {.Type = type, .ErrorCode = errorCode, .Description = If(text, "")}
        End Function

    End Class

    Public Class GPMessagesClass
        Inherits GPMessages
    End Class

    ''' <summary>A field as a geoprocessing value: its text is the field's name.</summary>
    Partial Public Class Field

        ''' <summary>
        ''' As in the base class, this stub always takes the text as the field's name and always
        ''' returns an empty informative message, so no text is ever reported as invalid.
        ''' </summary>
        Public Function SetAsText(text As String) As IGPMessage Implements IGPValue.SetAsText
            CType(Me, IFieldEdit).Name_2 = If(text, "")
            Return New GPMessage
        End Function

        Public Sub Empty() Implements IGPValue.Empty
            CType(Me, IFieldEdit).Name_2 = ""
        End Sub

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

    ''' <summary>Describes a feature class (e.g. a tool's output) by its catalog path, which is its text.</summary>
    Partial Public Class DEFeatureClass
        Inherits GPTextValue
        Implements Global.ESRI.ArcGIS.Geodatabase.IDEFeatureClass, Global.ESRI.ArcGIS.Geodatabase.IDETable, Global.ESRI.ArcGIS.Geodatabase.IDataElement, Global.ESRI.ArcGIS.esriSystem.IClone

        Public Property ShapeType As ESRI.ArcGIS.Geometry.esriGeometryType Implements Global.ESRI.ArcGIS.Geodatabase.IDEFeatureClass.ShapeType
        Public Property HasZ As Boolean Implements Global.ESRI.ArcGIS.Geodatabase.IDEFeatureClass.HasZ
        Public Property HasM As Boolean Implements Global.ESRI.ArcGIS.Geodatabase.IDEFeatureClass.HasM
        Public Property ShapeFieldName As String = "Shape" Implements IDEFeatureClass.ShapeFieldName
        Public Property Fields As IFields Implements Global.ESRI.ArcGIS.Geodatabase.IDETable.Fields

        Public Property CatalogPath As String Implements IDataElement.CatalogPath
            Get
                Return valueText
            End Get
            Set(value As String)
                valueText = If(value, "")
            End Set
        End Property

        Public ReadOnly Property Name As String Implements IDataElement.Name
            Get
                Return IO.Path.GetFileName(valueText)
            End Get
        End Property

        ''' <summary>A deep copy, fields included.</summary>
        Public Function Clone() As IClone Implements Global.ESRI.ArcGIS.esriSystem.IClone.Clone
            Dim copy As New DEFeatureClass With {.CatalogPath = CatalogPath, .ShapeType = ShapeType, .HasZ = HasZ, .HasM = HasM, .ShapeFieldName = ShapeFieldName}
            If Fields IsNot Nothing Then copy.Fields = CType(CType(Fields, IClone).Clone(), IFields)
            Return copy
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

    ''' <summary>Describes a workspace (a folder) by its path, which is its text.</summary>
    Partial Public Class DEWorkspace
        Inherits GPTextValue
        Implements Global.ESRI.ArcGIS.Geodatabase.IDataElement, Global.ESRI.ArcGIS.esriSystem.IClone

        Public Property CatalogPath As String Implements IDataElement.CatalogPath
            Get
                Return valueText
            End Get
            Set(value As String)
                valueText = If(value, "")
            End Set
        End Property

        Public ReadOnly Property Name As String Implements IDataElement.Name
            Get
                Return IO.Path.GetFileName(valueText.TrimEnd("\"c, "/"c))
            End Get
        End Property

        Public Function Clone() As IClone Implements Global.ESRI.ArcGIS.esriSystem.IClone.Clone
            Return New DEWorkspace With {.CatalogPath = CatalogPath}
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
