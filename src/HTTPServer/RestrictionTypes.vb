' Names three restriction kinds used within the HTTPServer namespace.
Namespace HTTPServer
Public Enum RestrictionTypes
    Users
    AllUsers
    Anonymous
End Enum
End Namespace
