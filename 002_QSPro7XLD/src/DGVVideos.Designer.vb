Partial Class DGVVideos

End Class
