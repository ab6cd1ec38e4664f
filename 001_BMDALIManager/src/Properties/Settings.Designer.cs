namespace BMDALI_Manager.Properties {
    
    
    internal sealed partial class Settings {
        
        public Settings() {
        }
    }
}
