<%@ WebHandler Language="VB" Class="GARROLIX.Directory.CVDownload" %>
