Partial Class GPSDataSet
End Class
