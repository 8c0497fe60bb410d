/* Stand-in for the Windows user32 library: GetAsyncKeyState answers from the key states that
   the start sets while a key is held. */
static short key_states[256];

short GetAsyncKeyState(int vkey)
{
    return vkey >= 0 && vkey < 256 ? key_states[vkey] : 0;
}

void SetAsyncKeyState(int vkey, int down)
{
    if (vkey >= 0 && vkey < 256)
        key_states[vkey] = down ? (short)0x8000 : 0;
}
