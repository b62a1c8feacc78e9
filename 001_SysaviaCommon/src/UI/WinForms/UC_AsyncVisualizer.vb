Imports System.Threading.Tasks
Imports System.Runtime.CompilerServices
Imports Sysavia.Common.Logging

Namespace UI.WinForms
''' <summary>
''' Overlay that shows a spinner and status text while work runs on a thread-pool task, reporting
''' start, failure and completion through events.
''' </summary>
Public Class UC_AsyncVisualizer(Of T)
    Implements IAsyncVisualizer(Of T)

    Property InProgressText As String Implements IAsyncVisualizer.InProgressText
    Property IgnoredExceptionTypes As IEnumerable(Of Type) Implements IAsyncVisualizer.IgnoredExceptionTypes


    Public Event ActionStarted As IAsyncVisualizer.ActionStartedEventHandler Implements IAsyncVisualizer.ActionStarted
    Public Event ActionFinalized As IAsyncVisualizer.ActionFinalizedEventHandler Implements IAsyncVisualizer.ActionFinalized
    Public Event ActionFaulted As IAsyncVisualizer.ActionFaultedEventHandler Implements IAsyncVisualizer.ActionFaulted
    Public Event ActionCompleted(obj As T) Implements IAsyncVisualizer(Of T).ActionCompleted
    ''' <summary>
    ''' Only satisfies the non-generic interface; the typed ActionCompleted above carries the
    ''' result.
    ''' </summary>
    Private Event ActionCompletedBase As IAsyncVisualizer.ActionCompletedEventHandler Implements IAsyncVisualizer.ActionCompleted
    Private logger As AdvancedLogger

    Sub New(ByVal logger As AdvancedLogger)
        InitializeComponent()
        Me.logger = logger
    End Sub

    Property LoaderImage As Image
        Get
            Return PB_Spinner.Image
        End Get
        Set(value As Image)
            PB_Spinner.Image = value
        End Set
    End Property


    Public Async Function DoAsync(asyncProc As Action, Optional logVerbosity As LogVerbosity = LogVerbosity.EveryThing) As Task Implements IAsyncVisualizer.DoAsync
        LoaderImage = PB_Spinner.Image

        ' A Nothing InProgressText leaves whatever text the label already shows.
        If InProgressText IsNot Nothing Then L_StatusText.Text = InProgressText

        RaiseEvent ActionStarted(Me)

        Try
            ' Await resumes on the caller's synchronization context, so when called from the UI
            ' thread the events below are raised on it.
            Await Task.Run(asyncProc)
        Catch ex As Exception
            ' Failure raises ActionFaulted instead of ActionFinalized and is not rethrown, so an
            ' awaiting caller sees normal completion.
            RaiseEvent ActionFaulted(Me, ex)
            Exit Function
        End Try

        RaiseEvent ActionFinalized(Me)
    End Function

    Public Async Function DoAsync(asyncProc As Func(Of T), Optional logVerbosity As LogVerbosity = LogVerbosity.EveryThing) As Task(Of T) Implements IAsyncVisualizer(Of T).DoAsync

        LoaderImage = PB_Spinner.Image

        If InProgressText IsNot Nothing Then L_StatusText.Text = InProgressText

        RaiseEvent ActionStarted(Me)

        Dim result As T
        Try
            result = Await Task.Run(asyncProc)
            ' Raised inside the Try, so an exception from a handler is reported through
            ' ActionFaulted and ActionFinalized is skipped.
            RaiseEvent ActionCompleted(result)

        Catch ex As Exception
            RaiseEvent ActionFaulted(Me, ex)
            ' Returns the default of T, Nothing for reference types, since result was never
            ' returned.
            Exit Function
        End Try

        RaiseEvent ActionFinalized(Me)
        Return result
    End Function

End Class

''' <summary>
'''   Extension methods for adding an AsyncVisualizer to the container.
''' </summary>
Public Module AsyncVisualizerControlExtension

    ''' <summary>
    '''   Adds an AsyncVisualizer to the container.
    ''' </summary>
    ''' <typeparam name="T">   Generic type parameter. </typeparam>
    ''' <param name="container">       The container. </param>
    ''' <param name="logger">          The logger. </param>
    ''' <param name="loaderImage">     The loader image. </param>
    ''' <param name="inProgressText">  Optional, the in progress text. </param>
    ''' <returns>
    '''   An IAsyncVisualizer(Of T)
    ''' </returns>
    <Extension()>
    Public Function AsAsyncVisualizer(Of T)(container As Control, logger As AdvancedLogger, loaderImage As Image,
                                            Optional inProgressText As String = Nothing) As IAsyncVisualizer(Of T)

        ' Fill docking plus BringToFront makes the overlay cover the container's existing
        ' children.
        Dim av As New UC_AsyncVisualizer(Of T)(logger) With {
            .Dock = DockStyle.Fill,
            .LoaderImage = loaderImage,
            .InProgressText = inProgressText
        }
        container.Controls.Add(av)
        av.BringToFront()
        Return av

    End Function

    ''' <summary>
    '''   Adds an AsyncVisualizer to the container.
    ''' </summary>
    ''' <param name="container">       The container. </param>
    ''' <param name="logger">          The logger. </param>
    ''' <param name="loaderImage">     The loader image. </param>
    ''' <param name="inProgressText">  Optional, the in progress text. </param>
    ''' <returns>
    '''   An IAsyncVisualizer
    ''' </returns>
    <Extension()>
    Public Function AsAsyncVisualizer(container As Control, logger As AdvancedLogger, loaderImage As Image,
                                      Optional inProgressText As String = Nothing) As IAsyncVisualizer


        ' NoParamClass stands in for T when the caller needs no typed result.
        Dim av As New UC_AsyncVisualizer(Of NoParamClass)(logger) With {
            .Dock = DockStyle.Fill,
            .LoaderImage = loaderImage,
            .InProgressText = inProgressText
        }
        container.Controls.Add(av)
        av.BringToFront()
        Return av

    End Function

End Module
End Namespace
