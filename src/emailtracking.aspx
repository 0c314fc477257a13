<%@ Page Inherits="Obsalia_EmailTracking" %>
