<%@ WebService Language="C#" Class="GridViewConfiguration" %>
