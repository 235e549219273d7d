' Stand-in for Outlook's type library enum OlObjectClass (Outlook is not on these machines).
' Only the member that gOutlook uses is declared.
Friend Enum OlObjectClass
    olMail = 43
End Enum
