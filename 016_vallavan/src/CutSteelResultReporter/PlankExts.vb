' Builds the WPF list view for cutting results and holds small helpers shared with the rest of the
' program. Load binds a list of Plank objects to a ListBox and gives each row a two-level layout.
' The upper part is a header of labelled Plank values, and below it a nested list box is bound to
' that plank's Cuts, whose items get a second, smaller template. The nested template is built
' first because the outer template's factory captures it. GetName and GetCount pull fields out of
' text shaped like a bracketed name followed by a count before an "x", Eq compares doubles within
' a tolerance, and the module-level brushes supply shared colours.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports CutSteelResultReporter

Namespace CutSteelResultReporter
''' <summary>
''' Members of a VB module are shared and visible throughout the namespace without qualification, so
''' callers use Load, GetName, Eq and the brushes directly.
''' </summary>
Public Module PlankExts
    ''' <summary>
    ''' Each brush is created once, when the module is first used, and the same instance is handed
    ''' to every control that uses it, for example every grid built in Load. ConvertFrom returns
    ''' Object, so these assignments rely on an implicit narrowing conversion to SolidColorBrush,
    ''' which compiles only with Option Strict off.
    ''' </summary>
    Public ColorTitleBackground As SolidColorBrush = New BrushConverter().ConvertFrom("#FF2E3440")
    Public ColorBackground As SolidColorBrush = New BrushConverter().ConvertFrom("#FF3B4453")
    Public ColorForeground As SolidColorBrush = New BrushConverter().ConvertFrom("#FF89CBFA")
    Public ColorForegroundGrey As SolidColorBrush = New BrushConverter().ConvertFrom("#FFD9DBDD")


    ''' <summary>
    ''' Brushes for property titles and values, split by whether a value can be edited. The strings
    ''' use the #AARRGGBB form, so the leading FF makes each one fully opaque.
    ''' </summary>
    Public PropertyTitle As SolidColorBrush = New BrushConverter().ConvertFrom("#FFd9dbdd")
    Public PropertyValueEditable As SolidColorBrush = New BrushConverter().ConvertFrom("#fff5f5f5")
    Public PropertyValueUnEditable As SolidColorBrush = New BrushConverter().ConvertFrom("#FF989da4")

    ''' <summary>
    ''' Returns the text between the first "[" and the first "]". The first "[" must come before the
    ''' first "]", and bt must not be Nothing, because Contains is called on it directly.
    ''' </summary>
    Function GetName(bt As String) As String
        ' Assigning to the function name sets the return value, so an empty string is returned
        ' whenever either bracket is missing.
        GetName = ""
        If bt.Contains("[") AndAlso bt.Contains("]") Then
            ' Worked example for "[P7] 3 x 600": "[" is at 0 and "]" at 3, so Substring(1,
            ' 3-0-1=2) gives "P7". With "[]" the length is 0 and the result is empty. Brackets are
            ' not paired, so for "[a[b]" the first "[" is used and the result is "a[b".
            GetName = bt.Substring(bt.IndexOf("[") + 1, bt.IndexOf("]") - bt.IndexOf("[") - 1)
        End If
    End Function

    ''' <summary>
    ''' Returns the trimmed text between the first "]" and the first lowercase "x", as a string with
    ''' no numeric check. An empty string is returned when either marker is absent or out of order.
    ''' </summary>
    Function GetCount(bt As String) As String
        GetCount = ""
        If bt.Contains("]") AndAlso bt.Contains("x") Then
            ' Guards the order of the markers. For "[x1] 3 x 500" the first "x" is at 1 and "]" is
            ' at 3, so the difference is -2 and the result stays empty even though a count
            ' follows. The uppercase "X" is never matched.
            If bt.IndexOf("x") - bt.IndexOf("]") > 0 Then
                ' For "[P7] 3 x 600", "]" is at 3 and "x" at 7, so Substring(4, 7-3-1=3) gives " 3
                ' ", and Trim reduces it to "3". When "x" directly follows "]" the difference is
                ' 1, the length is 0 and the result is empty.
                GetCount = bt.Substring(bt.IndexOf("]") + 1, bt.IndexOf("x") - bt.IndexOf("]") - 1).Trim()
            End If

        End If
    End Function

    ''' <summary>
    ''' Treats two doubles as equal when they differ by strictly less than tolerance. With the
    ''' default 0.001, the pair 1.0 and 1.0005 gives True, and 1.0 and 1.002 gives False. A
    ''' difference of exactly 0.001 gives False, and any NaN input gives False because the
    ''' comparison fails.
    ''' </summary>
    Function Eq(a As Double, b As Double, Optional tolerance As Double = 0.001) As Boolean
        Return Math.Abs(a - b) < tolerance
    End Function

    ''' <summary>
    ''' The rus list itself becomes the ItemsSource, so the ListBox shows those planks in list
    ''' order. List(Of T) raises no change notifications, so planks added or removed later are not
    ''' shown until ItemsSource is assigned again.
    ''' </summary>
    Sub Load(lb As ListBox, rus As List(Of Plank), parent As Window)
        ' Extended selection allows Shift and Ctrl multi-select, so lb.SelectedItems can hold
        ' several Plank objects at once.
        lb.SelectionMode = SelectionMode.Extended
        lb.ItemsSource = rus

        Dim StyleListBoxItem As New Style With {
            .TargetType = GetType(ListBoxItem)
        }

        ' Template for each cut inside a plank's nested list. It must be created before
        ' templateList, because that factory closure reads this variable when it sets the nested
        ' list box's ItemTemplate. Each call of the lambda builds a new Grid, so no element is
        ' shared between items, although ColorBackground is the one shared brush instance.
        Dim templateListItem As DataTemplate = TemplateGenerator.CreateDataTemplate(Function()

                                                                                        Dim gdGateProject As New Grid With {
                                                                                            .Background = ColorBackground
                                                                                        }

                                                                                        ' Two 25-pixel rows are defined, but every child
                                                                                        ' below is left in row 0, the Grid.Row default. The
                                                                                        ' second row therefore adds empty space, making each
                                                                                        ' cut item 50 pixels tall.
                                                                                        gdGateProject.RowDefinitions.Add(New RowDefinition() With {
                                                                                            .Height = New GridLength(25, GridUnitType.Pixel)})


                                                                                        gdGateProject.RowDefinitions.Add(New RowDefinition() With {
                                                                                            .Height = New GridLength(25, GridUnitType.Pixel)})


                                                                                        ' Defines thirteen columns, indices 0 to 12, the
                                                                                        ' same set as the outer template. GridUnitType.Auto
                                                                                        ' sizes a column to its content and does not use the
                                                                                        ' number given, while Pixel columns keep their
                                                                                        ' stated width.
                                                                                        gdGateProject.ColumnDefinitions.Add(New ColumnDefinition() With {
                                                                                                                                                .Width = New GridLength(30, GridUnitType.Auto)})

                                                                                        gdGateProject.ColumnDefinitions.Add(New ColumnDefinition() With {
                                                                                                                                                    .Width = New GridLength(30, GridUnitType.Pixel)})

                                                                                        gdGateProject.ColumnDefinitions.Add(New ColumnDefinition() With {
                                                                                                                                                    .Width = New GridLength(50, GridUnitType.Auto)})

                                                                                        gdGateProject.ColumnDefinitions.Add(New ColumnDefinition() With {
                                                                                                                                                    .Width = New GridLength(60, GridUnitType.Pixel)})
                                                                                        gdGateProject.ColumnDefinitions.Add(New ColumnDefinition() With {
                                                                                                                                                    .Width = New GridLength(50, GridUnitType.Auto)})

                                                                                        gdGateProject.ColumnDefinitions.Add(New ColumnDefinition() With {
                                                                                                                                                    .Width = New GridLength(60, GridUnitType.Pixel)})

                                                                                        gdGateProject.ColumnDefinitions.Add(New ColumnDefinition() With {
                                                                                                                                                    .Width = New GridLength(50, GridUnitType.Auto)})

                                                                                        gdGateProject.ColumnDefinitions.Add(New ColumnDefinition() With {
                                                                                                                                                    .Width = New GridLength(60, GridUnitType.Pixel)})

                                                                                        gdGateProject.ColumnDefinitions.Add(New ColumnDefinition() With {
                                                                                                                                                    .Width = New GridLength(50, GridUnitType.Auto)})

                                                                                        gdGateProject.ColumnDefinitions.Add(New ColumnDefinition() With {
                                                                                                                                                    .Width = New GridLength(60, GridUnitType.Pixel)})

                                                                                        ' The 5-pixel column at index 10 and the 70-pixel
                                                                                        ' columns at 11 and 12 receive no children in this
                                                                                        ' template.
                                                                                        gdGateProject.ColumnDefinitions.Add(New ColumnDefinition() With {
                                                                                                                                                    .Width = New GridLength(5, GridUnitType.Pixel)})
                                                                                        gdGateProject.ColumnDefinitions.Add(New ColumnDefinition() With {
                                                                                                                                                    .Width = New GridLength(70, GridUnitType.Pixel)})
                                                                                        gdGateProject.ColumnDefinitions.Add(New ColumnDefinition() With {
                                                                                                                                                    .Width = New GridLength(70, GridUnitType.Pixel)})



                                                                                        ' ---------------------------------------------------------------------------------------------------
                                                                                        '- Header
                                                                                        ' ---------------------------------------------------------------------------------------------------


                                                                                        Dim tb As New TextBlock() With {.Text = "ID: "}
                                                                                        ' Only columns 0 and 1 are filled here: a fixed
                                                                                        ' label and the cut's Name.
                                                                                        Grid.SetColumn(tb, 0)
                                                                                        gdGateProject.Children.Add(tb)

                                                                                        tb = New TextBlock()
                                                                                        ' The path "Name" is resolved against the current
                                                                                        ' element of the plank's Cuts collection, which
                                                                                        ' becomes this grid's DataContext. A missing or
                                                                                        ' misspelt property shows nothing and throws no
                                                                                        ' exception.
                                                                                        tb.SetBinding(TextBlock.TextProperty, "Name")
                                                                                        ' Wrapping breaks a long name inside the 30-pixel
                                                                                        ' column 1, but the fixed 25-pixel row still limits
                                                                                        ' how much of it is visible.
                                                                                        tb.TextWrapping = TextWrapping.Wrap
                                                                                        Grid.SetColumn(tb, 1)
                                                                                        gdGateProject.Children.Add(tb)

                                                                                        ' The returned grid becomes the visual content of
                                                                                        ' one cut item.
                                                                                        Return gdGateProject

                                                                                    End Function)

        ' Template for each Plank in rus: a header line in row 0 and, in row 1, the nested list of
        ' that plank's cuts.
        Dim templateList As DataTemplate = TemplateGenerator.CreateDataTemplate(Function()

                                                                                    Dim gdGateProject As New Grid With {
                                                                                        .Background = ColorBackground
                                                                                    }

                                                                                    ' Row 0 (25 px) holds the labelled header and row 1
                                                                                    ' (50 px) holds the nested list, so each plank's
                                                                                    ' grid is 75 pixels tall however many cuts it has.
                                                                                    gdGateProject.RowDefinitions.Add(New RowDefinition() With {
                                                                                        .Height = New GridLength(25, GridUnitType.Pixel)})


                                                                                    gdGateProject.RowDefinitions.Add(New RowDefinition() With {
                                                                                        .Height = New GridLength(50, GridUnitType.Pixel)})


                                                                                    ' Uses the same thirteen-column layout as the cut
                                                                                    ' template. Labels go in the even indices 0 to 8 and
                                                                                    ' bound values in the odd indices 1 to 9.
                                                                                    gdGateProject.ColumnDefinitions.Add(New ColumnDefinition() With {
                                                                                                                                            .Width = New GridLength(30, GridUnitType.Auto)})

                                                                                    gdGateProject.ColumnDefinitions.Add(New ColumnDefinition() With {
                                                                                                                                                .Width = New GridLength(30, GridUnitType.Pixel)})

                                                                                    gdGateProject.ColumnDefinitions.Add(New ColumnDefinition() With {
                                                                                                                                                .Width = New GridLength(50, GridUnitType.Auto)})

                                                                                    gdGateProject.ColumnDefinitions.Add(New ColumnDefinition() With {
                                                                                                                                                .Width = New GridLength(60, GridUnitType.Pixel)})
                                                                                    gdGateProject.ColumnDefinitions.Add(New ColumnDefinition() With {
                                                                                                                                                .Width = New GridLength(50, GridUnitType.Auto)})

                                                                                    gdGateProject.ColumnDefinitions.Add(New ColumnDefinition() With {
                                                                                                                                                .Width = New GridLength(60, GridUnitType.Pixel)})

                                                                                    gdGateProject.ColumnDefinitions.Add(New ColumnDefinition() With {
                                                                                                                                                .Width = New GridLength(50, GridUnitType.Auto)})

                                                                                    gdGateProject.ColumnDefinitions.Add(New ColumnDefinition() With {
                                                                                                                                                .Width = New GridLength(60, GridUnitType.Pixel)})

                                                                                    gdGateProject.ColumnDefinitions.Add(New ColumnDefinition() With {
                                                                                                                                                .Width = New GridLength(50, GridUnitType.Auto)})

                                                                                    gdGateProject.ColumnDefinitions.Add(New ColumnDefinition() With {
                                                                                                                                                .Width = New GridLength(60, GridUnitType.Pixel)})

                                                                                    gdGateProject.ColumnDefinitions.Add(New ColumnDefinition() With {
                                                                                                                                                .Width = New GridLength(5, GridUnitType.Pixel)})
                                                                                    gdGateProject.ColumnDefinitions.Add(New ColumnDefinition() With {
                                                                                                                                                .Width = New GridLength(70, GridUnitType.Pixel)})
                                                                                    gdGateProject.ColumnDefinitions.Add(New ColumnDefinition() With {
                                                                                                                                                .Width = New GridLength(70, GridUnitType.Pixel)})



                                                                                    ' ---------------------------------------------------------------------------------------------------
                                                                                    '- Header
                                                                                    ' ---------------------------------------------------------------------------------------------------


                                                                                    Dim tb As New TextBlock() With {.Text = "ID: "}
                                                                                    Grid.SetColumn(tb, 0)
                                                                                    gdGateProject.Children.Add(tb)

                                                                                    tb = New TextBlock()
                                                                                    ' Here "Name" is resolved against the Plank itself,
                                                                                    ' not a cut.
                                                                                    tb.SetBinding(TextBlock.TextProperty, "Name")
                                                                                    tb.TextWrapping = TextWrapping.Wrap
                                                                                    Grid.SetColumn(tb, 1)
                                                                                    gdGateProject.Children.Add(tb)


                                                                                    tb = New TextBlock() With {.Text = "Dia: "}
                                                                                    Grid.SetColumn(tb, 2)
                                                                                    gdGateProject.Children.Add(tb)

                                                                                    tb = New TextBlock()
                                                                                    ' The paths diameter, plankLength, count and wasted
                                                                                    ' must match property names on Plank exactly. Each
                                                                                    ' value is shown through WPF's default conversion to
                                                                                    ' text, with no number formatting applied.
                                                                                    tb.SetBinding(TextBlock.TextProperty, "diameter")
                                                                                    Grid.SetColumn(tb, 3)
                                                                                    gdGateProject.Children.Add(tb)

                                                                                    tb = New TextBlock() With {.Text = " Length: "}
                                                                                    Grid.SetColumn(tb, 4)
                                                                                    gdGateProject.Children.Add(tb)

                                                                                    tb = New TextBlock()
                                                                                    ' The plank length is the one header value styled
                                                                                    ' differently: bold, with the fixed DodgerBlue brush
                                                                                    ' rather than a module colour.
                                                                                    tb.SetBinding(TextBlock.TextProperty, "plankLength")
                                                                                    tb.FontWeight = FontWeights.Bold
                                                                                    tb.Foreground = Brushes.DodgerBlue
                                                                                    Grid.SetColumn(tb, 5)
                                                                                    gdGateProject.Children.Add(tb)


                                                                                    ' The labels "Count: " and "Wasted: " sit in Auto
                                                                                    ' columns 6 and 8, so their width follows their
                                                                                    ' text.
                                                                                    tb = New TextBlock() With {.Text = "Count: "}
                                                                                    Grid.SetColumn(tb, 6)
                                                                                    gdGateProject.Children.Add(tb)

                                                                                    tb = New TextBlock()
                                                                                    tb.SetBinding(TextBlock.TextProperty, "count")
                                                                                    Grid.SetColumn(tb, 7)
                                                                                    gdGateProject.Children.Add(tb)

                                                                                    tb = New TextBlock() With {.Text = "Wasted: "}
                                                                                    Grid.SetColumn(tb, 8)
                                                                                    gdGateProject.Children.Add(tb)

                                                                                    tb = New TextBlock()
                                                                                    tb.SetBinding(TextBlock.TextProperty, "wasted")
                                                                                    Grid.SetColumn(tb, 9)
                                                                                    gdGateProject.Children.Add(tb)

                                                                                    ' A nested ListBox lists the cuts of this plank. It
                                                                                    ' sits inside the outer ListBoxItem, so it has its
                                                                                    ' own selection and its own scrolling within the
                                                                                    ' 50-pixel row.
                                                                                    Dim lba As New ListBox
                                                                                    Grid.SetColumn(lba, 1)
                                                                                    Grid.SetRow(lba, 1)
                                                                                    ' Starting at column 1 with a span of 10 covers
                                                                                    ' indices 1 to 10, from under the name value to the
                                                                                    ' 5-pixel spacer. Column 0 is left as an indent, and
                                                                                    ' columns 11 and 12 stay empty.
                                                                                    Grid.SetColumnSpan(lba, 10)
                                                                                    lba.Background = ColorBackground
                                                                                    ' This assignment is why templateListItem has to be
                                                                                    ' created before this factory.
                                                                                    lba.ItemTemplate = templateListItem
                                                                                    ' The nested ItemsSource is bound, not assigned, so
                                                                                    ' each plank's list follows that plank's own Cuts
                                                                                    ' collection. The cut template then binds against
                                                                                    ' each cut.
                                                                                    lba.SetBinding(ItemsControl.ItemsSourceProperty, "Cuts")
                                                                                    gdGateProject.Children.Add(lba)
                                                                                    Return gdGateProject

                                                                                End Function)

        templateList.Triggers.Add(New DataTrigger With {
      .Value = True,
      .Binding = New System.Windows.Data.Binding("{Binding RelativeSource={RelativeSource Mode=FindAncestor, AncestorType={x:Type ListBoxItem}}, Path=IsSelected}")
      }
    )
        ' The same template object is used for every plank in lb.
        lb.ItemTemplate = templateList
        lb.DataContext = lb

    End Sub
End Module
End Namespace
