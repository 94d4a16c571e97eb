' Stand-in for ESRI ArcObjects (ESRI.ArcGIS.Framework): the types and members that the add-in calls, not ArcObjects itself.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing

Namespace ESRI.ArcGIS.Framework

    Public Enum esriProgressAnimationTypes
        esriProgressGlobe = 0
        esriDownloadFile = 1
        esriNoAnimation = 2
        esriProgressSpiral = 3
    End Enum

    Public Interface IDocument
    End Interface

    Public Interface IApplication
        ReadOnly Property Document As IDocument
        ReadOnly Property hWnd As Integer
        Property Caption As String
        Function FindExtensionByName(extensionName As String) As IExtension
    End Interface

    Public Interface IProgressDialog2
        Sub HideDialog()
        Sub ShowDialog()
        Property CancelEnabled As Boolean
        Property Title As String
        Property Description As String
        Property Animation As esriProgressAnimationTypes
    End Interface

    Public Interface IProgressDialogFactory
        Function Create(trackCancel As ITrackCancel, hWnd As Integer) As IStepProgressor
    End Interface

    ''' <summary>A stepped progress dialog without a window: it prints its messages to the console.</summary>
    Public Class ProgressDialog
        Implements IProgressDialog2, IStepProgressor

        Private m_message As String = ""

        ''' <summary>
        ''' This is only stored, so no Cancel button appears and nothing is ever cancelled, unlike
        ''' the ArcObjects dialog, which reports a cancel through its ITrackCancel.
        ''' </summary>
        Public Property CancelEnabled As Boolean Implements IProgressDialog2.CancelEnabled
        Public Property Title As String Implements IProgressDialog2.Title
        Public Property Description As String Implements IProgressDialog2.Description
        Public Property Animation As esriProgressAnimationTypes Implements IProgressDialog2.Animation
        Public Property MinRange As Integer Implements IStepProgressor.MinRange
        Public Property MaxRange As Integer = 100 Implements IStepProgressor.MaxRange
        Public Property StepValue As Integer = 1 Implements IStepProgressor.StepValue
        Public Property Position As Integer Implements IStepProgressor.Position

        ''' <summary>The message shown; a new message is printed.</summary>
        Public Property Message As String Implements IStepProgressor.Message
            Get
                Return m_message
            End Get
            Set(value As String)
                If value <> m_message AndAlso Not String.IsNullOrEmpty(value) Then Console.WriteLine("Progress: " & value)
                m_message = value
            End Set
        End Property

        ''' <summary>Advances the position by StepValue, not past MaxRange.</summary>
        Public Sub [Step]() Implements IStepProgressor.Step
            Position = Math.Min(Position + StepValue, MaxRange)
        End Sub

        ''' <summary>
        ''' Show, Hide, ShowDialog and HideDialog do nothing here, unlike ArcObjects, where they
        ''' open and close the progress window.
        ''' </summary>
        Public Sub Show() Implements IStepProgressor.Show
        End Sub

        Public Sub Hide() Implements IStepProgressor.Hide
        End Sub

        Public Sub ShowDialog() Implements IProgressDialog2.ShowDialog
        End Sub

        Public Sub HideDialog() Implements IProgressDialog2.HideDialog
        End Sub

    End Class

    ''' <summary>Makes progress dialogs; the stand-in uses neither the track cancel nor the owner window.</summary>
    Partial Public Class ProgressDialogFactory
        Implements IProgressDialogFactory

        Public Function Create(trackCancel As ITrackCancel, hWnd As Integer) As IStepProgressor Implements IProgressDialogFactory.Create
            Return New ProgressDialog()
        End Function

    End Class

    Public Class ProgressDialogFactoryClass
        Inherits ProgressDialogFactory
    End Class

End Namespace
