' Error code enumeration whose only defined value, zero, means success.
Imports System

Namespace edokadb
Public Enum LLBLError
    AllOk = 0
End Enum
End Namespace
