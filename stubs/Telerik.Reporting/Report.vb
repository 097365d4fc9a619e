' Stand-in for the report renderer (Telerik.Reporting).
