namespace My {
    
    
    /// <summary>
    /// Application的MyApplication扩展
    /// </summary>
    internal partial class MyApplication {
    }
}
