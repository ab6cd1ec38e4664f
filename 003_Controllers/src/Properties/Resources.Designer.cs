namespace Controllers.Properties {
    
    
    internal class Resources {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    resourceMan = new global::System.Resources.ResourceManager("Controllers.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }
        
        internal static global::System.Drawing.Bitmap Folder {
            get {
                return ((global::System.Drawing.Bitmap)(ResourceManager.GetObject("Folder")));
            }
        }
        
        internal static global::System.Drawing.Bitmap files_search_24 {
            get {
                return ((global::System.Drawing.Bitmap)(ResourceManager.GetObject("files_search_24")));
            }
        }
    }
}
