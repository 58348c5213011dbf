Imports ServiceStack

Namespace API.SIGEWeb.Models



End Namespace
