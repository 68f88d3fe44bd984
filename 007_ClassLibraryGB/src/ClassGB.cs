/*
 * XOR-scrambles a byte array in place with a keystream generated from a numeric seed, so a second
 * call with the same seed restores the original bytes.
 */
namespace ClassLibraryGB {
    
    public class ClassGB {
        
        public void encrypt(uint key, byte[] buffer) {
            try {
                uint key_a = 20000000;
                uint key_b = 30000000;
                uint key_c = 10000000;
                uint i = 0;
                
                if (((key == 0L) 
                            == true)) {
                    key = 1;
                }
                
                for (
                ; (i < buffer.Length); 
                i++) {
                    // Unchecked uint arithmetic wraps modulo 2^32. From seed 1 the first key is
                    // 50000000, and its bits 20–27 give 47 to XOR into byte 0.
                    key = key_a*(key % key_c) 
                                + key_b;
                    buffer[i] = ((byte)((buffer[i] ^ ((key >> 20) 
                                    & 255))));
                }
            }
            catch (global::System.Exception e) {
                global::ClassLibraryGB.My.MyProject.Application.Log.WriteException(e, global::System.Diagnostics.TraceEventType.Critical, "encrypt");
            }
        }
    }
}
