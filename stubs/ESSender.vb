' Stand-in for ESSender, outside code that can't be had here. ObravoTCAIHM only holds one in
' objSender and calls none of its members, so the class is empty.
Public Class ESSender
End Class
