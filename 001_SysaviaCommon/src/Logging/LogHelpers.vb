' Formatting helpers that turn values, sequences, exceptions and delegates into short text for log
' lines. The Dump overloads join a sequence with a delimiter, using "Nothing" for a missing
' sequence and, in most overloads, "Empty" for one with no elements. DumpShortList builds on Dump:
' it cuts a long list to a maximum and appends a total made by ItemsCount. WithName wraps a value
' as " with name= value", and GetRoot and GetActionName describe exceptions and delegates. The
' only shared state is a per-thread StringBuilder, used by the non-generic Dump.
Imports System.Runtime.CompilerServices
Imports System.Text

Namespace Logging

    Public Module LogHelpers

        ''' <summary>
        ''' Each thread gets its own builder, so calls on different threads never share one.
        ''' GetThreadStaticStringBuilder clears it on every call, so text built in it must be copied
        ''' out with ToString before the same thread asks for it again.
        ''' </summary>
        <ThreadStatic> Private _ThreadStaticStringBuilder As StringBuilder
        Private Function GetThreadStaticStringBuilder() As StringBuilder
            If _ThreadStaticStringBuilder Is Nothing Then _ThreadStaticStringBuilder = New StringBuilder()
            _ThreadStaticStringBuilder.Clear()
            Return _ThreadStaticStringBuilder
        End Function

#Region " Dump "
        ''' <summary>
        ''' Produces list of items delimited with <paramref name="delimiter"/>. Handles Nothing and Empty input.
        ''' </summary>
        ''' <param name="excludeNulls">Empty strings will be removed from list before results concatenation.</param>
        <Extension()>
        Function Dump(items As IEnumerable(Of String),
                             Optional delimiter As String = ", ",
                             Optional excludeNulls As Boolean = True) As String
            Dim resultStr As String

            ' "Nothing" and "Empty" tell a missing sequence apart from one with no elements. Count
            ' enumerates the sequence, and the Join below enumerates it a second time.
            If items Is Nothing Then
                resultStr = "Nothing"
            ElseIf items.Count = 0 Then
                resultStr = "Empty"
            Else
                If excludeNulls Then
                    ' Whitespace-only strings are dropped as well: {"a", " ", Nothing, "b"} gives
                    ' "a, b". If every item is dropped, the result is an empty string rather than
                    ' "Empty".
                    resultStr =
                        String.Join(delimiter,
                        From x In items
                        Where Not x Is Nothing AndAlso Not x.Trim = ""
                        )
                Else
                    resultStr = String.Join(delimiter, items)
                End If

            End If

            Return resultStr
        End Function

        <Extension()>
        Function Dump(Of T)(items As IEnumerable(Of T),
                            Optional textSelector As Func(Of T, String) = Nothing,
                             Optional delimiter As String = ", ",
                             Optional excludeNulls As Boolean = True) As String
            If textSelector Is Nothing Then
                textSelector = Function(e As T) e.ToString()
            End If
            Dim resultStr As String

            If items Is Nothing Then
                resultStr = "Nothing"
            ElseIf items.Count = 0 Then
                resultStr = "Empty"
            Else
                resultStr =
                    String.Join(delimiter,
                    From x In items
                    Select textSelector(x)
                    )
            End If
            ' Filtering works on the joined text. It is split on the delimiter, whitespace-only
            ' parts are dropped, and the rest are rejoined with filtering off. With ", ", selector
            ' results "a", " ", "b" join to "a,  , b", split into "a", " ", "b", and come back as
            ' "a, b". Text that itself contains the delimiter is split the same way. The "Nothing"
            ' and "Empty" markers pass through this step as single parts.
            If excludeNulls Then
                Return (From x In resultStr.Split({delimiter}, StringSplitOptions.None) Where Not x.Trim = "").Dump(Nothing, delimiter, False)
            End If

            Return resultStr
        End Function

        ''' <summary>
        ''' nested Dump
        ''' </summary>
        <Extension()>
        Function Dump(Of T, TKey)(items As IEnumerable(Of T),
                                textSelector As Func(Of T, TKey),
                                Optional delimiter As String = ", ",
                                Optional excludeNulls As Boolean = True) As String
            Dim resultItem As Object
            If items Is Nothing Then
                resultItem = "Nothing"
            ElseIf items.Count = 0 Then
                resultItem = "Empty"
            Else
                ' Each selected key is formatted by the generic overload with its default ToString
                ' selector, so keys of any type can be dumped. The text is returned through an
                ' Object variable.
                resultItem =
                    (From x In items
                    Select textSelector(x)
                    ).Dump(Nothing, delimiter, excludeNulls)
            End If

            Return resultItem
        End Function


        ''' <summary>
        ''' For ToString
        ''' </summary>
        <Extension()>
        Function Dump(items As IEnumerable,
                                Optional delimiter As String = ", ",
                                Optional excludeNulls As Boolean = True) As String
            If items Is Nothing Then Return "Nothing"

            Dim builder = GetThreadStaticStringBuilder()

            For Each x As Object In items
                Dim _nextStr = If(x Is Nothing, "", x.ToString)
                If excludeNulls AndAlso _nextStr = "" Then Continue For

                If builder.Length <> 0 Then
                    builder.Append(delimiter)
                End If

                builder.Append(_nextStr)
            Next

            ' "Nothing" is also returned when the sequence had no elements or every element was
            ' excluded, so this overload never returns "Empty" or an empty string.
            If builder.Length = 0 Then Return "Nothing"

            Return builder.ToString()
        End Function
#End Region

        ''' <param name="itemTypeName">Name will be suffixed with 's' unless there is exactly one item</param>
        <Extension()>
        Function DumpShortList(items As IEnumerable(Of String),
                              maxDisplayCount As Integer,
                              Optional itemTypeName As String = "item",
                              Optional delimiter As String = ", ",
                              Optional excludeNulls As Boolean = True) As String
            Dim resultStr As String
            ' The count comes from the full sequence before it is cut, so the suffix reports the
            ' real total. Five names with maxDisplayCount 3 and itemTypeName "user" give "a, b, c
            ' and more (users=5)".
            Dim itemsCountstr = LogHelpers.ItemsCount(items, itemTypeName)

            ' A Nothing sequence takes this branch, because OrElse stops before Count, and Dump
            ' turns it into "Nothing".
            If items Is Nothing OrElse items.Count <= maxDisplayCount Then 'no need cut items list
                resultStr = items.Dump(delimiter:=delimiter, excludeNulls:=excludeNulls)
            Else
                items = items.Take(maxDisplayCount)
                ' Filtering runs after Take, so fewer than maxDisplayCount items can be shown when
                ' some of the first ones are blank.
                If excludeNulls Then items = (From x In items Where Not String.IsNullOrWhiteSpace(x)).ToList 'cut, then exclude

                resultStr = items.Dump(delimiter:=delimiter, excludeNulls:=False)
                resultStr = resultStr & " and more (" & itemsCountstr & ")"
            End If

            Return resultStr
        End Function

        ''' <summary>
        ''' Cut before dump. Don't modyfy <paramref name="items"/>
        ''' </summary>
        <Extension()>
        Function DumpShortList(Of T)(items As IEnumerable(Of T),
                              textSelector As Func(Of T, String),
                              maxDisplayCount As Integer,
                              Optional itemTypeName As String = "item",
                              Optional delimiter As String = ", ",
                              Optional excludeNulls As Boolean = True) As String
            Dim resultStr As String
            Dim itemsCountstr = LogHelpers.ItemsCount(items, itemTypeName)

            If items Is Nothing OrElse items.Count <= maxDisplayCount Then 'no need cut items list
                ' Here excludeNulls is passed on to Dump, which filters after the cut in both
                ' branches.
                resultStr = items.Dump(textSelector, delimiter, excludeNulls)
            Else
                items = items.Take(maxDisplayCount)
                resultStr = items.Dump(textSelector, delimiter, excludeNulls)
                resultStr = resultStr & " and more (" & itemsCountstr & ")"
            End If

            Return resultStr
        End Function


        ''' <summary>
        ''' "s" suffix handling. Item(s).Count
        ''' </summary>
        <Extension()>
        Public Function ItemsCount(Of T)(items As IEnumerable(Of T), Optional itemName As String = "item") As String
            ' -1 marks a Nothing sequence. Every count except 1, including 0 and -1, gets the "s":
            ' 0 gives "items=0", 1 gives "item=1", and Nothing gives "items=-1".
            Dim count = If(items Is Nothing, -1, items.Count)

            If count <> 1 Then itemName += "s"

            Return itemName & "="c & count
        End Function

#Region " WithName "
        ''' <summary>
        ''' Result: "with name= selector(param)". Handles Nothing input.
        ''' </summary>
        <Extension()>
        Public Function WithName(Of T)(ByVal param As T,
                                       ByVal name As String,
                                       Optional textSelector As Func(Of T, String) = Nothing) As String
            ' Example: WithName(5, "id") gives " with id= 5", and a Nothing param gives " with id=
            ' Nothing".
            Dim resultString = " with " & name & "= "
            If param Is Nothing Then Return resultString & "Nothing"

            If textSelector Is Nothing Then
                Return resultString & param.ToString
            Else
                Return resultString & textSelector(param)
            End If
        End Function
        ''' <summary>
        ''' This overload is not marked as an extension, so it is called as an ordinary module
        ''' function. The selector may return any type, and that value's ToString is used.
        ''' </summary>
        Public Function WithName(Of T, TResult)(ByVal param As T, ByVal name As String, Optional textSelector As Func(Of T, TResult) = Nothing) As String
            Dim resultString As String

            If param Is Nothing Then
                resultString = " with " & name & "= Nothing"
            Else
                Dim val

                ' to handle compile-time overload method choosing: must call appropriate overload
                ' VB.NET innacurately choose overload by the NULLREF value (Nothing)
                If textSelector Is Nothing Then
                    val = param.ToString
                Else
                    val = (textSelector(param))
                End If


                ' A selector result of Nothing prints as "Nothing", the same as a Nothing param.
                resultString = " with " & name & "= " & If(val Is Nothing, "Nothing", val.ToString)
            End If

            Return resultString
        End Function

        ''' <param name="typeName">Name will be suffixed with 's' >1 item</param>
        <Extension()>
        Public Function WithName(Of T)(param As IEnumerable(Of T),
                                       name As String,
                                       Optional typeName As String = "Item") As String
            ' At most 20 elements are shown; Nothing elements become blanks, which DumpShortList
            ' drops. The label is typeName plus "s", so the defaults give " with Items= a, b", and
            ' a longer list ends with " and more (items=25)".
            Dim items = param.DumpShortList(Function(x) If(x Is Nothing, "", x.ToString), 20, "item")
            Dim itemCount = If(param Is Nothing, -1, param.Count)

            Return " with " & typeName & "s= " & items

        End Function
#End Region


        ''' <summary>
        ''' Get inner most exception by digging in InnerException property until inner most exception found
        ''' </summary>
        <Extension>
        Public Function GetRoot(ex As Exception) As Exception
            ' Recursion follows InnerException down to the deepest exception. A Nothing ex comes
            ' back as Nothing, and an exception with no inner one comes back as itself.
            If ex Is Nothing OrElse ex.InnerException Is Nothing Then Return ex

            Return GetRoot(ex.InnerException)
        End Function
        ''' <remarks>Namespace.ClassName.MethodName-based naming conventions</remarks>
        <Extension()>
        Public Function GetActionName(action As [Delegate],
                                      logVerbosity As LogVerbosity, callerMethodName As String,
                                      Optional ignoreLoggingOptions As Boolean = False) As String
            ' divide executable and description in request to send to LogCodeSection
            Dim methodNameIn = "Execute" & If(ignoreLoggingOptions, "Silent", "")
            Dim description As String
            If action Is Nothing Then
                description = callerMethodName & " "
            Else
                ' action.Target is Nothing for a delegate to a Shared method, which is named by its
                ' declaring type. Example with action Nothing: caller "Load" and
                ' ignoreLoggingOptions True give "ExecuteSilent Load ".
                description = callerMethodName & "-> " & If(action.Target Is Nothing, action.Method.DeclaringType, action.Target.GetType).FullName.Replace(action.Method.Name, "") & ": " & action.Method.Name & " "
            End If

            ' Example: with caller "Load" and an instance delegate to Save on type App.Worker, the
            ' result is "Execute Load-> App.Worker: Save ". Replace first removes any occurrence
            ' of the method name from the type's full name.
            Return methodNameIn & " " & description
        End Function

    End Module


End Namespace
