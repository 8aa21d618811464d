<%@ Application Inherits="_global_asax" %>
