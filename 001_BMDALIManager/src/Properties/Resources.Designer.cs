namespace BMDALI_Manager.Properties {
    
    
    internal class Resources {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    resourceMan = new global::System.Resources.ResourceManager("BMDALI_Manager.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }
        
        internal static global::System.Drawing.Bitmap dali_control_Grey_small8 {
            get {
                return ((global::System.Drawing.Bitmap)(ResourceManager.GetObject("dali_control_Grey_small8")));
            }
        }
    }
}
