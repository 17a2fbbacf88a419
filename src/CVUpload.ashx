<%@ WebHandler Language="VB" Class="GARROLIX.Directory.CVUpload" %>
