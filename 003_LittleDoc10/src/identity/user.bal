Anonymous
