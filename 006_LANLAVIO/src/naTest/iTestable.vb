' One predicate taking a parameter hashtable; daqBoard answers it for the key busy.
Option Strict On
Option Explicit On 

Namespace naTest

Public Interface iTestable

    Function testObj(ByRef oPrms As Hashtable) As Boolean

End Interface

End Namespace
