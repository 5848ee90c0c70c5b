Namespace Inventor
End Namespace
