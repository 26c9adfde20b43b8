<%@ WebService Language="C#" Class="Pelvera.Dockit.Services15.SPMetadataUpdaterService, App" %>
