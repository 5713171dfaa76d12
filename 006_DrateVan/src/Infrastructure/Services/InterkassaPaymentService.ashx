<%@ WebHandler Language="C#" Class="DrateVan.Infrastructure.Services.InterkassaPaymentService" %>
