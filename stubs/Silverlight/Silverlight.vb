' A plain stand-in for the Silverlight plug-in's run-time library, which can't be had here: only
' the types and members that the project calls, a small loader for its .xaml files, a text screen
' (each element's ToString) instead of drawing, and a few members through which the plug-in's
' part starts the application and hands it input.
Imports System.Collections.Specialized
Imports System.Windows.Controls
Imports System.Windows.Input

Namespace System.Windows

    Public Class Application
        Public Event Startup As EventHandler(Of StartupEventArgs)
        Public Event [Exit] As EventHandler
        Public Event UnhandledException As EventHandler(Of ApplicationUnhandledExceptionEventArgs)
        Public Property RootVisual As FrameworkElement

        ' The plug-in's part: it raises these once App is created, when the page closes, and
        ' for an exception that no code caught, learning whether it was handled.
        Public Sub RaiseStartup()
            RaiseEvent Startup(Me, New StartupEventArgs)
        End Sub

        Public Sub RaiseExit()
            RaiseEvent [Exit](Me, EventArgs.Empty)
        End Sub

        Public Function RaiseUnhandledException(ByVal exception As Exception) As Boolean
            Dim e As New ApplicationUnhandledExceptionEventArgs With {.ExceptionObject = exception}
            RaiseEvent UnhandledException(Me, e)
            Return e.Handled
        End Function

        ''' <summary>
        ''' Reads the .xaml that the Uri names from the component's assembly and builds its elements
        ''' under the component. Layout attributes and property elements are passed over.
        ''' </summary>
        Public Shared Sub LoadComponent(ByVal component As Object, ByVal resourceLocator As Uri)
            Dim path = resourceLocator.OriginalString.Split("component/").Last()
            Using stream = component.GetType().Assembly.GetManifestResourceStream(path)
                Build(XElement.Load(stream), component, component)
            End Using
        End Sub

        Private Shared Function Build(ByVal xaml As XElement, ByVal element As Object, ByVal root As Object) As Object
            For Each attribute In xaml.Attributes()
                Dim name = attribute.Name.LocalName
                Dim [property] = element.GetType().GetProperty(name)
                Dim [event] = element.GetType().GetEvent(name)
                If [property] IsNot Nothing Then
                    [property].SetValue(element, FromText(attribute.Value, [property].PropertyType))
                ElseIf [event] IsNot Nothing Then
                    [event].AddEventHandler(element, [Delegate].CreateDelegate([event].EventHandlerType, root, attribute.Value))
                End If
            Next
            For Each child In xaml.Elements().Where(Function(x) Not x.Name.LocalName.Contains("."))
                Dim part = Build(child, Activator.CreateInstance(GetType(Panel).Assembly.GetType("System.Windows.Controls." & child.Name.LocalName)), root)
                If TypeOf element Is Panel Then
                    CType(element, Panel).Children.Add(part)
                Else
                    CType(element, UserControl).Content = part
                End If
            Next
            Return element
        End Function

        Friend Shared Function FromText(ByVal text As String, ByVal type As Type) As Object
            If type.IsEnum Then Return [Enum].Parse(type, text)
            Return Convert.ChangeType(text, type)
        End Function
    End Class

    Public Class StartupEventArgs
        Inherits EventArgs
    End Class

    Public Class ApplicationUnhandledExceptionEventArgs
        Inherits EventArgs
        Public Property ExceptionObject As Exception
        Public Property Handled As Boolean
    End Class

    Public Class RoutedEventArgs
        Inherits EventArgs
    End Class

    Public Class Deployment
        Public Shared ReadOnly Property Current As New Deployment
        Public ReadOnly Property Dispatcher As New Threading.Dispatcher
    End Class

    Public Class FrameworkElement
        Public Property Name As String
        Public Event KeyDown As EventHandler(Of KeyEventArgs)

        ' The plug-in's part: a key pressed while this element has the focus.
        Public Sub PressKey(ByVal key As Key)
            RaiseEvent KeyDown(Me, New KeyEventArgs(key))
        End Sub

        Protected Overridable Function Parts() As IEnumerable(Of FrameworkElement)
            Return {}
        End Function

        Public Function FindName(ByVal name As String) As Object
            If Me.Name = name Then Return Me
            Return Parts().Select(Function(part) part.FindName(name)).FirstOrDefault(Function(found) found IsNot Nothing)
        End Function

        Public Overrides Function ToString() As String
            Return String.Join(Environment.NewLine, Parts())
        End Function
    End Class

End Namespace

Namespace System.Windows.Controls

    Public Class UserControl
        Inherits FrameworkElement
        Public Property Content As FrameworkElement

        Protected Overrides Function Parts() As IEnumerable(Of FrameworkElement)
            Return {Content}
        End Function
    End Class

    Public Class Panel
        Inherits FrameworkElement
        Public ReadOnly Property Children As New List(Of FrameworkElement)

        Protected Overrides Function Parts() As IEnumerable(Of FrameworkElement)
            Return Children
        End Function
    End Class

    Public Class Grid
        Inherits Panel
    End Class

    Public Class StackPanel
        Inherits Panel
    End Class

    Public Class TextBlock
        Inherits FrameworkElement
        Public Property Text As String

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    Public Class Button
        Inherits FrameworkElement
        Public Property Content As Object
        Public Event Click As EventHandler(Of RoutedEventArgs)

        ' The plug-in's part: a click on the button.
        Public Sub PerformClick()
            RaiseEvent Click(Me, New RoutedEventArgs)
        End Sub

        Public Overrides Function ToString() As String
            Return "[" & Content.ToString() & "]"
        End Function
    End Class

    Public Class DataGrid
        Inherits FrameworkElement
        Public Property AutoGenerateColumns As Boolean
        Public Property SelectedItem As Object
        Public Event LoadingRow As EventHandler(Of DataGridRowEventArgs)
        ''' <summary>
        ''' In Silverlight the BeginningEdit arguments carry Cancel, Row and Column, and a handler
        ''' can cancel the edit; this stub's arguments are empty and BeginEdit always goes on, so a
        ''' handler cannot stop an edit here.
        ''' </summary>
        Public Event BeginningEdit As EventHandler(Of DataGridBeginningEditEventArgs)
        Public Event CellEditEnded As EventHandler(Of DataGridCellEditEndedEventArgs)
        Private WithEvents collection As INotifyCollectionChanged
        Private rows As New List(Of DataGridRow)

        Private m_ItemsSource As IEnumerable
        Public Property ItemsSource() As IEnumerable
            Get
                Return m_ItemsSource
            End Get
            Set(ByVal value As IEnumerable)
                m_ItemsSource = value
                collection = TryCast(value, INotifyCollectionChanged)
                LoadRows()
            End Set
        End Property

        Private Sub Collection_Changed(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs) Handles collection.CollectionChanged
            If Not ItemsSource.Cast(Of Object).Contains(SelectedItem) Then SelectedItem = Nothing
            LoadRows()
        End Sub

        ' Row containers are reused in order, as the plug-in recycles them while the grid scrolls.
        Private Sub LoadRows()
            Dim items = ItemsSource.Cast(Of Object).ToList()
            rows = items.Select(Function(item, i) If(i < rows.Count, rows(i), New DataGridRow)).ToList()
            For i = 0 To rows.Count - 1
                rows(i).DataContext = items(i)
                RaiseEvent LoadingRow(Me, New DataGridRowEventArgs With {.Row = rows(i)})
            Next
        End Sub

        Public Function BeginEdit() As Boolean
            If SelectedItem Is Nothing Then Return False
            RaiseEvent BeginningEdit(Me, New DataGridBeginningEditEventArgs)
            Return True
        End Function

        ' The plug-in's part: text typed into a cell of the selected row, in edit mode.
        Public Sub TypeInCell(ByVal column As String, ByVal text As String)
            Dim [property] = SelectedItem.GetType().GetProperty(column)
            [property].SetValue(SelectedItem, Application.FromText(text, [property].PropertyType))
        End Sub

        ''' <summary>
        ''' This stub raises CellEditEnded and returns True even when no edit was begun, while
        ''' Silverlight's CommitEdit ends only an edit in progress.
        ''' </summary>
        Public Function CommitEdit() As Boolean
            RaiseEvent CellEditEnded(Me, New DataGridCellEditEndedEventArgs)
            Return True
        End Function

        Public Overrides Function ToString() As String
            Dim columns = If(AutoGenerateColumns AndAlso rows.Count > 0, rows(0).DataContext.GetType().GetProperties(), Array.Empty(Of Reflection.PropertyInfo)())
            Dim lines As New List(Of String) From {"    " & String.Join(" | ", columns.Select(Function(column) column.Name))}
            For i = 0 To rows.Count - 1
                Dim row = rows(i)
                Dim line = If(row.DataContext Is SelectedItem, ">", " ") & (i + 1).ToString().PadLeft(2) & " | " & String.Join(" | ", columns.Select(Function(column) column.GetValue(row.DataContext)))
                If row.Background IsNot Nothing Then line &= " | " & row.Background.ToString()
                If Not Double.IsNaN(row.Height) Then line &= " | height " & row.Height
                lines.Add(line)
            Next
            Return String.Join(Environment.NewLine, lines)
        End Function
    End Class

    ''' <summary>
    ''' Unlike Silverlight's DataGridRow, which is a control, this is a plain holder with just these
    ''' three properties; Height starts at NaN, as in Silverlight, and the text screen prints it
    ''' only once something sets it.
    ''' </summary>
    Public Class DataGridRow
        Public Property DataContext As Object
        Public Property Background As Media.SolidColorBrush
        Public Property Height As Double = Double.NaN
    End Class

    Public Class DataGridRowEventArgs
        Inherits EventArgs
        Public Property Row As DataGridRow
    End Class

    Public Class DataGridBeginningEditEventArgs
        Inherits EventArgs
    End Class

    Public Class DataGridCellEditEndedEventArgs
        Inherits EventArgs
    End Class

End Namespace

Namespace System.Windows.Input

    ''' <summary>
    ''' Only Insert and Delete exist in this stub, so Enum.Parse fails for any other key name, while
    ''' Silverlight's Key enumeration covers the whole keyboard.
    ''' </summary>
    Public Enum Key
        Insert
        Delete
    End Enum

    Public Class KeyEventArgs
        Inherits RoutedEventArgs
        Public ReadOnly Property Key As Key

        Public Sub New(ByVal key As Key)
            Me.Key = key
        End Sub
    End Class

End Namespace

Namespace System.Windows.Media

    Public Structure Color
        Public A, R, G, B As Byte

        ' As Silverlight prints a colour: #AARRGGBB.
        Public Overrides Function ToString() As String
            Return "#" & A.ToString("X2") & R.ToString("X2") & G.ToString("X2") & B.ToString("X2")
        End Function
    End Structure

    Public NotInheritable Class Colors
        Public Shared ReadOnly Property Yellow As New Color With {.A = 255, .R = 255, .G = 255}
    End Class

    Public Class SolidColorBrush
        Private ReadOnly color As Color

        Public Sub New(ByVal color As Color)
            Me.color = color
        End Sub

        Public Overrides Function ToString() As String
            Return color.ToString()
        End Function
    End Class

End Namespace

Namespace System.Windows.Threading

    Public Class Dispatcher
        Private ReadOnly queued As New Queue(Of Action)

        ''' <summary>
        ''' Silverlight's BeginInvoke returns a DispatcherOperation and runs the call on the UI
        ''' thread; this stub returns nothing and only queues the call until RunQueued drains the
        ''' queue.
        ''' </summary>
        Public Sub BeginInvoke(ByVal d As [Delegate], ByVal ParamArray args() As Object)
            queued.Enqueue(Sub() d.DynamicInvoke(args))
        End Sub

        ' The plug-in's part: it runs what is queued after each input.
        Public Sub RunQueued()
            While queued.Count > 0
                queued.Dequeue()()
            End While
        End Sub
    End Class

End Namespace

Namespace System.Windows.Browser

    Public NotInheritable Class HtmlPage
        Public Shared ReadOnly Property Window As New HtmlWindow
    End Class

    ' Stands in for the page's script engine: the script goes to standard error, as a browser's
    ' error console would show it.
    Public Class HtmlWindow
        Public Function Eval(ByVal code As String) As Object
            Console.Error.WriteLine(code)
            Return Nothing
        End Function
    End Class

End Namespace
