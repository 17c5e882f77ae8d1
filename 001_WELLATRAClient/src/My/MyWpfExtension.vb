' Supplies the My.Application, My.Computer, My.User, My.Windows and My.Log shortcuts for a WPF
' project, and is compiled only when _MyType is not "Empty". Computer, User, Windows and Log each
' come from a ThreadSafeObjectProvider, which creates its object on first use and keeps one per
' thread. MyWindows holds one default instance per window type. That instance is built on the
' first read of its property through Create__Instance__, and it is dropped by assigning Nothing.
' The partial Application class adds Info, which describes the executing assembly.
#If _MyType <> "Empty" Then

Namespace My
    '''<summary>
    ''' Module used to define the properties that are available in the My Namespace for WPF Projects.
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Module MyWpfExtension
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Application() As Application
            Get
                ' Application.Current is cast to the project's own Application class, so a current
                ' application of another type would make CType throw. When there is no current
                ' application the result is Nothing.
                Return CType(Global.System.Windows.Application.Current, Application)
            End Get
        End Property
        ''' <summary>
        ''' GetInstance builds the Computer object on its first call on a thread and returns that
        ''' same object on later calls from that thread.
        ''' </summary>
        Private s_Computer As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Devices.Computer)
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Computer() As Global.Microsoft.VisualBasic.Devices.Computer
            Get
                Return s_Computer.GetInstance()
            End Get
        End Property
        Private s_User As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.ApplicationServices.User)
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property User() As Global.Microsoft.VisualBasic.ApplicationServices.User
            Get
                Return s_User.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' The window holder is itself per thread, so each thread has its own set of default window
        ''' instances in the m_ fields below.
        ''' </summary>
        Private s_Windows As New ThreadSafeObjectProvider(Of MyWindows)
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823")> _
        Friend ReadOnly Property Windows() As MyWindows
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                Return s_Windows.GetInstance()
            End Get
        End Property
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
        Friend NotInheritable Class MyWindows

#Region "Windows Forms Featured Properties"
            ''' <summary>
            ''' ThreadStatic gives each thread its own table, which starts as Nothing and is created
            ''' on first need. Keys are the window types currently under construction; the stored
            ''' values are unused.
            ''' </summary>
            <Global.System.ThreadStatic()> Private Shared s_WindowBeingCreated As Global.System.Collections.Hashtable
            <Global.System.Diagnostics.DebuggerHidden()> _
            Private Shared Function Create__Instance__(Of T As {New, Global.System.Windows.Window})(ByVal instance As T) As T
                If instance Is Nothing Then
                    If s_WindowBeingCreated IsNot Nothing Then
                        If s_WindowBeingCreated.ContainsKey(GetType(T)) Then
                            Throw New Global.System.InvalidOperationException("The window cannot be accessed via My.Windows from the Window constructor.")
                        End If
                    Else
                        s_WindowBeingCreated = New Global.System.Collections.Hashtable
                    End If
                    ' The type is recorded while the window is constructed. A constructor that reads its
                    ' own default instance then hits the check above and throws instead of recursing
                    ' without end.
                    s_WindowBeingCreated.Add(GetType(T), Nothing)
                    Try
                        ' The Finally removes the type even when the constructor throws, so a
                        ' later read can try again instead of being reported as recursive.
                        Return Global.System.Activator.CreateInstance(Of T)()
                    Finally
                        s_WindowBeingCreated.Remove(GetType(T))
                    End Try
                Else
                    Return instance
                End If
            End Function
            <Global.System.Diagnostics.DebuggerHidden()> _
            Private Sub Dispose__Instance__(Of T As Global.System.Windows.Window)(ByRef instance As T)
                instance = Nothing
            End Sub
            <Global.System.Diagnostics.DebuggerHidden()> _
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Sub New()
                MyBase.New()
            End Sub
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function Equals(ByVal o As Object) As Boolean
                Return MyBase.Equals(o)
            End Function
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function GetHashCode() As Integer
                Return MyBase.GetHashCode
            End Function
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Friend Overloads Function [GetType]() As Global.System.Type
                Return GetType(MyWindows)
            End Function
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function ToString() As String
                Return MyBase.ToString
            End Function

            ''' <summary>
            ''' The field is public but hidden from the editor. Reading it directly skips lazy
            ''' creation and can give Nothing.
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> Public m_ActivationWindow As ActivationWindow
            ''' <summary>
            ''' The getter builds the window on first read and caches it. The setter accepts only
            ''' Nothing or the current instance and then clears the cache, so the next read builds a
            ''' fresh window. The three properties below follow the same pattern.
            ''' </summary>
            Public Property ActivationWindow() As ActivationWindow
                Get
                    Me.m_ActivationWindow = Create__Instance__(Me.m_ActivationWindow)
                    Return Me.m_ActivationWindow
                End Get
                Set(ByVal value As ActivationWindow)
                    ' Assigning the cached object, or Nothing when nothing is cached, does
                    ' nothing.
                    If (value Is Me.m_ActivationWindow) Then
                        Return
                    End If
                    If (Not (value) Is Nothing) Then
                        Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Me.m_ActivationWindow)
                End Set
            End Property
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> Public m_DialogWindow As DialogWindow
            Public Property DialogWindow() As DialogWindow
                Get
                    Me.m_DialogWindow = Create__Instance__(Me.m_DialogWindow)
                    Return Me.m_DialogWindow
                End Get
                Set(ByVal value As DialogWindow)
                    If (value Is Me.m_DialogWindow) Then
                        Return
                    End If
                    If (Not (value) Is Nothing) Then
                        Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Me.m_DialogWindow)
                End Set
            End Property
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> Public m_DWindow As DWindow
            Public Property DWindow() As DWindow
                Get
                    Me.m_DWindow = Create__Instance__(Me.m_DWindow)
                    Return Me.m_DWindow
                End Get
                Set(ByVal value As DWindow)
                    If (value Is Me.m_DWindow) Then
                        Return
                    End If
                    If (Not (value) Is Nothing) Then
                        Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Me.m_DWindow)
                End Set
            End Property
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> Public m_MainWindow As MainWindow
            Public Property MainWindow() As MainWindow
                Get
                    Me.m_MainWindow = Create__Instance__(Me.m_MainWindow)
                    Return Me.m_MainWindow
                End Get
                Set(ByVal value As MainWindow)
                    If (value Is Me.m_MainWindow) Then
                        Return
                    End If
                    If (Not (value) Is Nothing) Then
                        Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Me.m_MainWindow)
                End Set
            End Property
#End Region
        End Class
        Private s_Log As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Logging.Log)
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Log() As Global.Microsoft.VisualBasic.Logging.Log
            Get
                Return s_Log.GetInstance()
            End Get
        End Property
    End Module
End Namespace
Partial Class Application
    Inherits Global.System.Windows.Application
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Friend ReadOnly Property Info() As Global.Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        Get
            ' A new AssemblyInfo is created on every read and always describes the assembly
            ' running this code.
            Return New Global.Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(Global.System.Reflection.Assembly.GetExecutingAssembly())
        End Get
    End Property
End Class

#End If
