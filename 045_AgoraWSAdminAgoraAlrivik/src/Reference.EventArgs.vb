' Wraps the outcome of asynchronous calls as event arguments. Each class receives an object array
' of returned values, together with the error, the cancellation flag and the caller's state token,
' and exposes typed read-only properties over fixed slots of that array. Only code in the same
' assembly can build these objects, so the code that finishes a call fills the array and hands it
' over, and completion handlers then read the properties. Every property first calls the base
' class check, which throws when the call failed or was cancelled, and only then casts its slot.
' Slot order must therefore match the order in which the completing code fills the array; the
' classes share no state with one another.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Namespace Agora.Alrivik


''' <summary>
''' The debugger steps over code in this class, so stepping into a property getter returns straight
''' to the caller. The designer category attribute makes design tools open the file as code instead
''' of in a visual designer.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class TableDetailsGetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Holds the array reference as passed in, not a copy, so later changes by its creator show
    ''' through the properties. This class reads slot 0 as the feedback list and slot 1 as the table
    ''' item, so the array needs at least two elements.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Friend keeps construction inside this assembly. The base class stores the error, the
    ''' cancelled flag and the user state, and exposes them through its Error, Cancelled and
    ''' UserState properties, which handlers can read without triggering any exception.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        ' The base constructor call must be the first statement in a Visual Basic constructor, so
        ' the base state is set before the results array is stored.
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoQueryFeedBackList
        Get
            ' Throws a TargetInvocationException wrapping Error when an error is set; otherwise it
            ' throws an InvalidOperationException when Cancelled is true. It runs before the array
            ' is touched, because a failed or cancelled call may leave results empty or Nothing,
            ' and the caller should see the real failure instead of an index or null error.
            Me.RaiseExceptionIfNecessary
            ' Converting an Object slot to a class type passes Nothing through unchanged and
            ' throws InvalidCastException when the slot holds another type. An empty array throws
            ' IndexOutOfRangeException here.
            Return CType(Me.results(0),csDtoQueryFeedBackList)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property pTableItem() As csDtoTableItem
        Get
            Me.RaiseExceptionIfNecessary
            ' Reads slot 1. For example, with a one-element array Result still works, but this
            ' getter throws IndexOutOfRangeException, because index 1 lies outside an array of
            ' length 1.
            Return CType(Me.results(1),csDtoTableItem)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class TableLookupGetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' The layout is the feedback list in slot 0 and the lookup object in slot 1, so an array
    ''' shorter than two elements breaks pLookup only.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Stores the array without checking its length or its contents, so any mismatch with the
    ''' expected layout only surfaces when a property is read.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoQueryFeedBackList
        Get
            ' The check runs on every read and caches nothing, so each access to a failed result
            ' throws again rather than returning a stale value.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),csDtoQueryFeedBackList)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property pLookup() As csDtoLookup
        Get
            Me.RaiseExceptionIfNecessary
            ' Each getter checks and casts on its own, so a handler may read pLookup without
            ' reading Result first, and the order of reads has no effect.
            Return CType(Me.results(1),csDtoLookup)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class TreeListGetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Slot 0 is the feedback list and slot 1 is a tree list. This is the same layout
    ''' TreeBranchListGetCompletedEventArgs uses, but the two types are distinct and not
    ''' interchangeable as handler parameters.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoQueryFeedBackList
        Get
            Me.RaiseExceptionIfNecessary
            ' A slot holding Nothing yields Nothing here without any error, so a handler must test
            ' for Nothing before using the list.
            Return CType(Me.results(0),csDtoQueryFeedBackList)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property pTreeList() As csDtoTreeList
        Get
            Me.RaiseExceptionIfNecessary
            ' The cast checks only the runtime type of slot 1. Anything that is not a
            ' csDtoTreeList, or a subclass of it, throws InvalidCastException at this read.
            Return CType(Me.results(1),csDtoTreeList)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class TreeBranchListGetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Same two-slot layout as the tree list arguments above: the feedback list first, then the
    ''' tree list.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoQueryFeedBackList
        Get
            Me.RaiseExceptionIfNecessary
            ' If an error is present, the exception is thrown from this getter and slot 0 is never
            ' examined.
            Return CType(Me.results(0),csDtoQueryFeedBackList)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property pTreeList() As csDtoTreeList
        Get
            Me.RaiseExceptionIfNecessary
            ' Requires results to hold at least two elements; a Nothing array raises
            ' NullReferenceException instead.
            Return CType(Me.results(1),csDtoTreeList)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class TreeRecursiveGetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Uses three slots: feedback list at 0, query item at 1 and recursive tree list at 2, so the
    ''' array must hold three elements for every property here to work.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoQueryFeedBackList
        Get
            Me.RaiseExceptionIfNecessary
            ' Slot 0 is read independently of the other two, so it stays readable even when later
            ' slots are missing.
            Return CType(Me.results(0),csDtoQueryFeedBackList)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property pQueryItem() As csDtoQueryItem
        Get
            Me.RaiseExceptionIfNecessary
            ' The query item sits in the middle slot. Reordering the array fill in the completing
            ' code would silently swap what this property and pTreeRecursiveList see, or make
            ' their casts fail.
            Return CType(Me.results(1),csDtoQueryItem)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property pTreeRecursiveList() As csDtoTreeRecursiveList
        Get
            Me.RaiseExceptionIfNecessary
            ' With a two-element array, Result and pQueryItem succeed while this getter alone
            ' throws IndexOutOfRangeException for index 2.
            Return CType(Me.results(2),csDtoTreeRecursiveList)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class LanguageTransKeysGetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Unlike most classes here, slot 0 is a Boolean rather than a feedback list, and slot 1
    ''' carries the translation list.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            ' Under Visual Basic conversion rules, CType of an Object to Boolean turns Nothing
            ' into False, unboxes a Boolean, and parses a string such as "True". A value it cannot
            ' convert throws InvalidCastException, so False may mean either a false reply or an
            ' empty slot.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property pTransList() As csDtoTranslateList
        Get
            Me.RaiseExceptionIfNecessary
            ' Slot 1 is read only after the error check, so a failed call never exposes a
            ' partially filled translation list.
            Return CType(Me.results(1),csDtoTranslateList)
        End Get
    End Property
End Class


'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class LanguageListGetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' A single-slot result: only index 0 is read, so any further elements in the array are
    ''' ignored.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoLanguageList
        Get
            Me.RaiseExceptionIfNecessary
            ' Returns whatever csDtoLanguageList instance slot 0 holds, with no copying, so
            ' changes made by one handler are seen by others reading the same arguments.
            Return CType(Me.results(0),csDtoLanguageList)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class LanguageGetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As LS_LANGUAGE
        Get
            Me.RaiseExceptionIfNecessary
            ' The slot must hold an LS_LANGUAGE or a subtype; otherwise the cast throws
            ' InvalidCastException.
            Return CType(Me.results(0),LS_LANGUAGE)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class DictionaryListGetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoDictionaryList
        Get
            Me.RaiseExceptionIfNecessary
            ' Nothing in slot 0 comes back as Nothing, so an absent list and a missing value look
            ' the same to the handler.
            Return CType(Me.results(0),csDtoDictionaryList)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class DinctionaryFindDescriptionCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' Converting an Object to String follows Visual Basic rules: Nothing stays Nothing, a
            ' string is returned as is, and a convertible value such as the integer 42 becomes the
            ' text "42" instead of raising an error.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class DictionaryUpdateCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' The layout is a Boolean outcome in slot 0 and the dictionary item in slot 1.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            ' An empty slot 0 reads as False, the same as an explicit false result, because of the
            ' conversion of Nothing to a value type.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property pDictionaryItem() As csDtoDictionaryItem
        Get
            Me.RaiseExceptionIfNecessary
            ' The item is read from slot 1 after the same failure check, so a cancelled call
            ' throws here instead of returning a stale item.
            Return CType(Me.results(1),csDtoDictionaryItem)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class DictionaryDeleteCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            ' Only slot 0 is used; a boxed Boolean unboxes directly and Nothing gives False.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class TreeHierarchyFindCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoTreeHierarchyItem
        Get
            Me.RaiseExceptionIfNecessary
            ' Returns a single hierarchy item from slot 0, or Nothing when that slot is empty.
            Return CType(Me.results(0),csDtoTreeHierarchyItem)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class TreeHierarchyFindSiblingsCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Three slots: the hierarchy list at 0, and two integers at 1 and 2 exposed as Category and
    ''' ParentID.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoTreeHierarchyList
        Get
            Me.RaiseExceptionIfNecessary
            ' The list comes from slot 0; the two integer properties below do not depend on it
            ' being present.
            Return CType(Me.results(0),csDtoTreeHierarchyList)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property Category() As Integer
        Get
            Me.RaiseExceptionIfNecessary
            ' Converting an Object to Integer turns Nothing into 0, rounds a Double to the nearest
            ' even integer (2.5 becomes 2, 3.5 becomes 4), and throws OverflowException for a
            ' value beyond the Integer range, so 0 cannot be told apart from an absent value.
            Return CType(Me.results(1),Integer)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property ParentID() As Integer
        Get
            Me.RaiseExceptionIfNecessary
            ' Slot 2 must exist; with a two-element array, this getter throws
            ' IndexOutOfRangeException while Category still works.
            Return CType(Me.results(2),Integer)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class TreeHierarchyFindChildrenCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Same three-slot layout as the siblings arguments, so completing code fills both in the same
    ''' order.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoTreeHierarchyList
        Get
            Me.RaiseExceptionIfNecessary
            ' Slot 0 holds the children list; Nothing passes through unchanged.
            Return CType(Me.results(0),csDtoTreeHierarchyList)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property Category() As Integer
        Get
            Me.RaiseExceptionIfNecessary
            ' Subject to the same Integer conversion rules as the siblings class: an empty slot
            ' reads as 0.
            Return CType(Me.results(1),Integer)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property ParentID() As Integer
        Get
            Me.RaiseExceptionIfNecessary
            ' Slot 2 supplies ParentID; a string slot such as "7" converts to 7 under Visual Basic
            ' conversion rules, while non-numeric text throws InvalidCastException.
            Return CType(Me.results(2),Integer)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class TreeHierarchyDeleteCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Slot 0 is the Boolean outcome and slot 1 the hierarchy list, a layout shared with the add
    ''' and update arguments below.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            ' Nothing in slot 0 reads as False, so a handler cannot tell a failed delete reply
            ' from an absent value by this property alone.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property List() As csDtoTreeHierarchyList
        Get
            Me.RaiseExceptionIfNecessary
            ' The list is returned as stored, with no copy, so any changes to it reach every
            ' holder of the reference.
            Return CType(Me.results(1),csDtoTreeHierarchyList)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class TreeHierarchyDeleteAllCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            ' Single Boolean slot; an empty or missing array fails with an index or null error
            ' only after the failure check has passed.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class TreeHierarchyAddCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Layout: Boolean in slot 0, hierarchy list in slot 1.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            ' The failure check comes first, so on error the thrown exception carries the original
            ' error and not a conversion fault.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property List() As csDtoTreeHierarchyList
        Get
            Me.RaiseExceptionIfNecessary
            ' Requires at least two elements in results; the list is cast without any Nothing
            ' check.
            Return CType(Me.results(1),csDtoTreeHierarchyList)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class TreeHierarchyUpdateCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Same two-slot layout as the add and delete arguments.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            ' A boxed Boolean unboxes directly; any other convertible value goes through Visual
            ' Basic conversion rules.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property List() As csDtoTreeHierarchyList
        Get
            Me.RaiseExceptionIfNecessary
            ' Slot 1 holds the list; a wrong type there throws InvalidCastException at this read,
            ' not when the object is built.
            Return CType(Me.results(1),csDtoTreeHierarchyList)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class QueryExecuteCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' The feedback list is in slot 0 and the record set in slot 1.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoQueryFeedBackList
        Get
            Me.RaiseExceptionIfNecessary
            ' Reading Result on a cancelled call throws InvalidOperationException, since
            ' cancellation is checked after the error.
            Return CType(Me.results(0),csDtoQueryFeedBackList)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property pRecordSet() As csDtoRecordSet
        Get
            Me.RaiseExceptionIfNecessary
            ' The record set reference is returned directly from slot 1 with no copy.
            Return CType(Me.results(1),csDtoRecordSet)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class QueryExecuteSQLCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Same layout as the plain execute arguments: feedback, then record set.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoQueryFeedBackList
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),csDtoQueryFeedBackList)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property pRecordSet() As csDtoRecordSet
        Get
            Me.RaiseExceptionIfNecessary
            ' Slot 1 may hold Nothing, and it is returned as Nothing without any error.
            Return CType(Me.results(1),csDtoRecordSet)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class QueryPageGetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Three slots: feedback list at 0, record set at 1, and a Boolean flag at 2.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoQueryFeedBackList
        Get
            Me.RaiseExceptionIfNecessary
            ' Reading the feedback list does not depend on slots 1 and 2 being present.
            Return CType(Me.results(0),csDtoQueryFeedBackList)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property pRecordSet() As csDtoRecordSet
        Get
            Me.RaiseExceptionIfNecessary
            ' The record set is cast only after the failure check, so a cancelled page request
            ' throws here.
            Return CType(Me.results(1),csDtoRecordSet)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property PageWasReady() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            ' Slot 2 converts to Boolean with Nothing giving False, so an array whose third
            ' element is empty reports the page as not ready, while an array of only two elements
            ' throws IndexOutOfRangeException.
            Return CType(Me.results(2),Boolean)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class QueryPageHandleCloseCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoQueryFeedBackList
        Get
            Me.RaiseExceptionIfNecessary
            ' Only slot 0 is used here, holding the feedback list.
            Return CType(Me.results(0),csDtoQueryFeedBackList)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class QueryExecuteTemplateCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Layout: feedback list at slot 0, record set at slot 1.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoQueryFeedBackList
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),csDtoQueryFeedBackList)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property pRecordSet() As csDtoRecordSet
        Get
            Me.RaiseExceptionIfNecessary
            ' Requires a second array element; the property throws InvalidCastException if that
            ' element is not a record set.
            Return CType(Me.results(1),csDtoRecordSet)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class QueryTemplateLoadCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Slot 0 holds the feedback list and slot 1 holds the loaded query item.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoQueryFeedBackList
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),csDtoQueryFeedBackList)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property Query() As csDtoQueryItem
        Get
            Me.RaiseExceptionIfNecessary
            ' Returns the query item from slot 1, or Nothing when that slot is empty.
            Return CType(Me.results(1),csDtoQueryItem)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class QueryValidateCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoQueryFeedBackList
        Get
            Me.RaiseExceptionIfNecessary
            ' Single-slot result; extra array elements are ignored.
            Return CType(Me.results(0),csDtoQueryFeedBackList)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class QueryValidateSQLCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoQueryFeedBackList
        Get
            Me.RaiseExceptionIfNecessary
            ' Same single feedback slot as the validation arguments above, with the same rules on
            ' Nothing and on wrong types.
            Return CType(Me.results(0),csDtoQueryFeedBackList)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class QueryLookupTestX1CompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoLookupDynamicList
        Get
            Me.RaiseExceptionIfNecessary
            ' The four lookup test classes differ only in the list type expected in slot 0; a slot
            ' holding one of the other list types throws InvalidCastException.
            Return CType(Me.results(0),csDtoLookupDynamicList)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class QueryLookupTestX2CompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoLookupFixedList
        Get
            Me.RaiseExceptionIfNecessary
            ' Slot 0 must hold a csDtoLookupFixedList or a subtype of it.
            Return CType(Me.results(0),csDtoLookupFixedList)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class QueryLookupTestX3CompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoLookupPeriodList
        Get
            Me.RaiseExceptionIfNecessary
            ' Slot 0 is cast to the period list type; Nothing passes through.
            Return CType(Me.results(0),csDtoLookupPeriodList)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class QueryLookupTestX4CompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoLookupHierarchyList
        Get
            Me.RaiseExceptionIfNecessary
            ' Slot 0 is cast to the hierarchy list type after the same failure check.
            Return CType(Me.results(0),csDtoLookupHierarchyList)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class QueryFieldDetailsGetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' The feedback list is in slot 0 and the field item in slot 1.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoQueryFeedBackList
        Get
            Me.RaiseExceptionIfNecessary
            ' An error on the call is rethrown here wrapped in a TargetInvocationException, whose
            ' InnerException holds the original error.
            Return CType(Me.results(0),csDtoQueryFeedBackList)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property FieldItem() As csDtoFieldItem
        Get
            Me.RaiseExceptionIfNecessary
            ' Slot 1 supplies the field item; the array must hold at least two elements.
            Return CType(Me.results(1),csDtoFieldItem)
        End Get
    End Property
End Class
End Namespace
