<%@ WebService Language="VB" Class="GWSDTA.GWSDTA.ContractorService" %>
